' Drives the EDI trading-partner settings screen. Config_LoadAll reads the partners, the look-up
' lists and the logging level, then fills the partner list. Partner_Load copies one partner's
' fields, transaction pages and option grids into the controls, and Partner_FromScreen copies them
' back. Saving runs Config_SaveAll, then Partner_FromScreen, then Partner_SaveList, and reloads
' everything. Removing a transaction or partner, and assigning customers or warehouses, writes to
' the database as soon as the user confirms. All handlers act on m_CurrentPartner, and
' m_LoadingPartner keeps half-filled controls from being read back.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.EDI
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports System.Linq
Imports ACCTivateApp.ACCTivate
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate

''' <Summary>
''' Acctivate Configuration 
''' </Summary>
Partial Public Class ConfigEDI : Inherits Acctivate.ConfigControl

#Region "EDI Transactions - Shared"

    ''' <summary>
    ''' Callback signature that takes a grid, the row and column index of one of its cells, and a
    ''' default text value.
    ''' </summary>
    Public Delegate Sub dgv_ColumnChangeDelegate(ByVal Grid As DataGridView, ByVal Row As Integer, ByVal Column As Integer, ByVal DefaultValue As String)

    ' =================================================================================================
    ' PARTNER - SAVE LIST - WE JUST MAKE SURE THAT ALL OPTIONS ARE WRITTEN
    ' =================================================================================================
    Private Sub Partner_SaveList(ByVal Session As ACCTivate.Session)

        ' Copies the on-screen partner's grids into its option tables first, so SaveItem below
        ' writes the latest grid edits; a Nothing partner is ignored by Partner_SaveOptions.
        Partner_SaveOptions(m_CurrentPartner)

        ' Every partner in the observable list is saved. This includes ones added by
        ' Partner_CreateNew that were never put in m_Partners.
        For Each Item As EDIPartner In m_PartnerList
            Item.SaveItem(Session)
        Next

        ' The logging level is one company-wide option, not a per-partner one; CStr2 turns the
        ' combo's selected value into text.
        Dim selectedErrOption As String = CStr2(cboErrorLoggingLevel.SelectedValue)

        ' The option is written only when the selection differs from m_ErrOption, the value
        ' Config_LoadAll read, so an untouched combo causes no write.
        If m_ErrOption.IsNotEqual(selectedErrOption, True) Then Session.Company.SetOption("EDI", "LoggingLevel", selectedErrOption)

    End Sub

    ' =================================================================================================
    ' PARTNER - SAVE OPTIONS FOR SELECTED PARTNER
    ' =================================================================================================
    Private Sub Partner_SaveOptions(ByVal Partner As EDIPartner)

        ' Nothing to do when no partner is selected, for example right after Partner_Remove
        ' cleared m_CurrentPartner.
        If (Partner Is Nothing) Then Exit Sub

        ' A warehouse partner ("W") only owns the 940 and 945 grids besides its own options grid.
        ' Other partners own the six customer-side grids. dgv_Save skips any transaction the
        ' partner lacks, so only present transactions are written.
        If Partner.PartnerType.Equals("W") Then ' PARTNER - WAREX
            ' An empty transaction ID makes dgv_Save target the partner's own Options table
            ' instead of a transaction's.
            dgv_Save(dgvPartner, Partner, "")
            dgv_Save(dgv940, Partner, "940")
            dgv_Save(dgv945, Partner, "945")
        Else ' STANDARD PARTNER
            dgv_Save(dgvPartner, Partner, "")
            dgv_Save(dgv810, Partner, "810")
            dgv_Save(dgv997, Partner, "997")
            dgv_Save(dgv850, Partner, "850")
            dgv_Save(dgv855, Partner, "855")
            dgv_Save(dgv856, Partner, "856")
            dgv_Save(dgv861, Partner, "861")
        End If

    End Sub

    ' =================================================================================================
    ' PARTNER - TRANSACTION ADD
    ' =================================================================================================
    Private Sub Partner_TransactionAdd(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Items of the add-transaction popup carry the transaction ID, such as "850", in Tag; any
        ' other sender is ignored.
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If (ToolItem Is Nothing) Then Exit Sub

        Try
            ' CStr of the Tag; the same text is used as the TransactionInfo key and to pick the
            ' page to refresh below.
            Dim EDIType As String = CStr(ToolItem.Tag)

            ' The new transaction exists only in memory until Partner_SaveList writes it. The
            ' popup is built from Partner_TransactionList with ExistingItems False, so it offers
            ' only IDs the partner does not already have.
            m_CurrentPartner.TransactionInfo.Add(EDIType, New EDITransaction(m_CurrentPartner, EDIType, m_EDI.Session.User.CompanyID))

            ' Only the page of the added transaction is refreshed. Transaction_Load fills its
            ' controls and, outside a partner load, calls Config_EditModeOverrides, which unlocks
            ' them in edit mode.
            Select Case ToolItem.Tag.ToString()
                Case "810"
                    page810Invoice_Load(m_CurrentPartner)

                Case "850"
                    page850PO_Load(m_CurrentPartner)

                Case "855"
                    page855CustOrderAck_Load(m_CurrentPartner)

                Case "856"
                    page856Shipment_Load(m_CurrentPartner)

                Case "861"
                    page861CustReceivingAdvice_Load(m_CurrentPartner)

                Case "940"
                    page940Order_Load(m_CurrentPartner)

                Case "945"
                    page945Shipment_Load(m_CurrentPartner)

                Case "997"
                    page997FA_Load(m_CurrentPartner)
            End Select

        Catch ex As Exception
            ' The stack is printed for debugging and the exception is rethrown, so the caller
            ' still sees the failure.
            ex.SimpleStack.DebugPrint

            Throw
        End Try

    End Sub


    ' =================================================================================================
    ' PARTNER - TRANSACTION LIST
    ' =================================================================================================
    Private Function Partner_TransactionList(ByVal Partner As EDIPartner, ByVal ExistingItems As Boolean) As Hashtable
        ' Maps each offered transaction's display name to its ID, ready to become popup menu items
        ' whose Tag is the ID.
        Dim RetVal = New Hashtable()

        ' The partner's NCR option picks which list of types a new transaction must belong to.
        Dim IsNCRPartner = Partner.Option_IsTrue("NCR")
        ' Warehouse partners may only add warehouse types, and other partners may only add
        ' non-warehouse types.
        Dim IsWarehouse = (Partner.PartnerType = "W")
        Dim Include = False

        For Each Item As String In TransactionType.SupportedTypes
            Include = False

            ' For removal, the rule is simply "the partner has it"; the NCR and warehouse filters
            ' apply only to additions.
            If ExistingItems Then
                Include = Partner.TransactionInfo.ContainsKey(Item)
            Else
                ' For additions, a type must be missing and pass both filters below. Example: a
                ' non-NCR customer partner lacking 855 gets 855 offered only if 855 is in
                ' NonNCRTypes and not in WarehouseTypes.
                Include = Not Partner.TransactionInfo.ContainsKey(Item)

                If IsNCRPartner Then
                    Include = Include And TransactionType.NCRTypes.ContainsThis(Item, True)
                Else
                    Include = Include And TransactionType.NonNCRTypes.ContainsThis(Item, True)
                End If

                If IsWarehouse Then
                    Include = Include And TransactionType.WarehouseTypes.ContainsThis(Item, True)
                Else
                    Include = Include And Not TransactionType.WarehouseTypes.ContainsThis(Item, True)
                End If
            End If

            ' Keyed by the display name from TransactionTypeName; the value is the ID the menu
            ' item will carry.
            If Include Then RetVal.Add(TransactionTypeName.Item(Item), Item)
        Next

        ' An empty result still returns the empty table, but first shows the reason as a one-line
        ' popup just below btnAddTran.
        If RetVal.Count = 0 Then
            Dim MsgString = If(ExistingItems,
                $"{Partner.PartnerID} has no transactions that can be removed.",
                $"No additional transactions are available for {Partner.PartnerID}."
            )

            Common.PopupMenu(Nothing, New String() {MsgString}, btnAddTran, 0, btnAddTran.Size.Height, Nothing)
        End If

        Return RetVal

    End Function

    ' =================================================================================================
    ' PARTNER - TRANSACTION REMOVE
    ' =================================================================================================
    Private Sub Partner_TransactionRemove(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Items of the remove-transaction popup carry the transaction ID in Tag; any other sender
        ' is ignored.
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If ToolItem Is Nothing Then Exit Sub

        ' CONFIRM
        If DialogResult.OK <> MessageBox.Show(MSG_SETTING_WILLUPDATENOW, TITLE_EDI_CONFIG, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) Then Exit Sub ' CONFIRM

        ' DELETES
        Try

            ' DELETE
            Dim SQLText As String = (
                "DELETE FROM [dbo].[tbEDIPartnerTransactionOption] WHERE [GUIDPartnerTransaction]=@GUIDPartnerTransaction;" &
                "DELETE FROM [dbo].[tbEDIPartnerTransaction] WHERE [GUIDPartnerTransaction]=@GUIDPartnerTransaction;")

            ' The transaction's options are deleted before the transaction row that owns them, in
            ' one batch. The GUID comes from the in-memory transaction held under the item's Tag.
            Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartnerTransaction", CType(m_CurrentPartner.TransactionInfo(ToolItem.Tag.ToString()), EDITransaction).GUIDPartnerTransaction)}, False)
                ' Runs on the session's shared ADO.NET connection; Using disposes only the
                ' command, and disposing a SqlCommand does not close its connection.
                CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                CMD.ExecuteNonQuery()
            End Using

            ' OTHERWISE IT WILL RELOAD THE ITEM FROM THE SERVER
            m_CurrentPartner.TransactionInfo.Remove(ToolItem.Tag.ToString())

            ' The partner no longer has this transaction, so Transaction_Load now shows the page
            ' unchecked and empty, with the grid's columns cleared.
            Select Case ToolItem.Tag.ToString()
                Case "810"
                    page810Invoice_Load(m_CurrentPartner)

                Case "850"
                    page850PO_Load(m_CurrentPartner)

                Case "855"
                    page855CustOrderAck_Load(m_CurrentPartner)

                Case "856"
                    page856Shipment_Load(m_CurrentPartner)

                Case "861"
                    page861CustReceivingAdvice_Load(m_CurrentPartner)

                Case "940"
                    page940Order_Load(m_CurrentPartner)

                Case "945"
                    page945Shipment_Load(m_CurrentPartner)

                Case "997"
                    page997FA_Load(m_CurrentPartner)
            End Select

        Catch ex As Exception
            ex.SimpleStack.DebugPrint()
            Throw

        End Try

    End Sub

#End Region

#Region "EDI Assignments"

    ''' <summary>
    ''' Signature for a lookup that hands the chosen customer's key back through the ByRef argument.
    ''' </summary>
    Public Delegate Sub CustomerLookupEventHandler(ByRef GUIDCustomer As String)

    ' =================================================================================================
    ' PARTNER - CUSTOMER ASSIGN
    ' =================================================================================================
    Private Sub Partner_CustomerAssign(ByVal GUIDPartner As String, ByVal GUIDCustomer As String)

        ' An empty customer key is rejected before any confirmation is asked.
        If GUIDCustomer.IsEmpty() Then
            MessageBox.Show("Invalid Customer.", TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' CONFIRM
            If DialogResult.OK <> MessageBox.Show(MSG_SETTING_WILLUPDATENOW, TITLE_EDI_CONFIG, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) Then Exit Sub

            Try
                ' In VELVATRA mode a value that is not a GUID is matched against CustomerID instead.
                ' The menu tag may then carry a customer ID, although the parameter is still named
                ' @GUIDCustomer.
                Dim SQLText As String = (
                    "UPDATE [tbCustomerInfo] SET [GUIDPartner]=@GUIDPartner FROM [tbCustomerInfo] WHERE " &
                    If(Common.IsVELVATRA() AndAlso Not GUIDCustomer.IsGUID(), "[CustomerID]", "[GUIDCustomer]") &
                    "=@GUIDCustomer")

                ' Partner_Assignment passes an empty GUIDPartner to end an assignment. That value
                ' goes through Common.NullIf against "" before it is bound.
                Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartner", Common.NullIf(GUIDPartner, "")), New SqlParameter("@GUIDCustomer", GUIDCustomer)}, False)
                    CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                    CMD.ExecuteNonQuery()

                    ' The assignment list is refilled after the update so the change shows at
                    ' once; this needs no save.
                    lvwAssignments_Fill()
                End Using

            Catch ex As Exception
                ex.SimpleStack.DebugPrint()
                Throw

            End Try
        End If

    End Sub

    ' =================================================================================================
    ' PARTNER - CUSTOMER SELECT
    ' =================================================================================================
    Private Sub Partner_CustomerSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The menu was built from m_CustomerKV, so Tag holds that list's Value column.
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If ToolItem Is Nothing Then Exit Sub

        ' The tag holds the customer's GUID or, in VELVATRA mode, possibly its ID.
        Partner_CustomerAssign(m_CurrentPartner.GUIDPartnerAsString, ToolItem.Tag.ToString())

    End Sub

    ' =================================================================================================
    ' PARTNER - WAREHOUSE ASSIGN
    ' =================================================================================================
    Private Sub Partner_WarehouseAssign(ByVal GUIDPartner As String, ByVal GUIDWarehouse As String)

        ' An empty warehouse key is rejected before any confirmation is asked.
        If GUIDWarehouse.IsEmpty() Then
            MessageBox.Show("Invalid Warehouse.", TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' CONFIRM
            If DialogResult.OK <> MessageBox.Show(MSG_SETTING_WILLUPDATENOW, TITLE_EDI_CONFIG, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) Then Exit Sub

            Try
                ' Warehouses are matched by GUID only; there is no fallback to an ID as there is
                ' for customers.
                Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters("UPDATE [tbWarehouse] SET [GUIDPartner]=@GUIDPartner WHERE [GUIDWarehouse]=@GUIDWarehouse", New SqlParameter() {New SqlParameter("@GUIDPartner", Common.NullIf(GUIDPartner, "")), New SqlParameter("@GUIDWarehouse", GUIDWarehouse)}, False)
                    CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                    CMD.ExecuteNonQuery()

                    ' The list is refilled after the update, so the new or ended link shows
                    ' without a save.
                    lvwAssignments_Fill()
                End Using

            Catch ex As Exception
                ex.SimpleStack.DebugPrint()
                Throw

            End Try
        End If

    End Sub

    ' =================================================================================================
    ' PARTNER - WAREHOUSE SELECT
    ' =================================================================================================
    Private Sub Partner_WarehouseSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Items of the warehouse popup come from m_WarehouseKV, whose values are warehouse GUIDs.
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If ToolItem Is Nothing Then Exit Sub

        Partner_WarehouseAssign(m_CurrentPartner.GUIDPartnerAsString, ToolItem.Tag.ToString())

    End Sub

    ' =================================================================================================
    ' PARTNER - CUSTOMERS
    ' =================================================================================================
    Private Function PartnerCustomerDT(ByVal Session As ACCTivate.Session, ByVal GUIDPartner As String) As DataTable

        Try
            ' Customers are linked to a partner through tbCustomerInfo.GUIDPartner. GUID and ID
            ' must stay the first two columns, because lvwAssignments_Fill uses column 0 as the
            ' tag and column 1 as the item text. The IS NULL filter drops the null row the LEFT
            ' JOINs give a partner without customers.
            Dim CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(
                "SELECT [GUID]=c.[GUIDCustomer],[ID]=c.[CustId],c.[CompanyName],c.[Name],c.[City],c.[State],c.[Country] " &
                "FROM [dbo].[tbEDIPartner] p " &
                "LEFT JOIN [tbCustomerInfo] ci ON ci.[GUIDPartner]=p.[GUIDPartner] " &
                "LEFT JOIN [tbCustomer] c ON c.[GUIDCustomer]=ci.[GUIDCustomer] " &
                "WHERE p.[GUIDPartner]=@GUIDPartner AND NOT c.[GUIDCustomer] IS NULL " &
                "ORDER BY c.[CustId]", New SqlParameter() {New SqlParameter("@GUIDPartner", GUIDPartner)}, False)

            CMD.Connection = Session.Connections.ConnectionADODotNet

            ' Common.ReturnDataTable runs the command and returns its rows as a table named
            ' "Data".
            Return Common.ReturnDataTable(CMD, "Data", False)

        Catch ex As Exception
            ex.SimpleStack.DebugPrint()
            Throw

        End Try

    End Function

    ' =================================================================================================
    ' PARTNER - VENDORS
    ' =================================================================================================
    Private Function PartnerVendorDT(ByVal Session As ACCTivate.Session, ByVal GUIDPartner As String) As DataTable

        ' Same column shape as PartnerCustomerDT, GUID then ID first, but vendors link to the
        ' partner directly through tbVendor.GUIDPartner.
        Dim SQLText As String = (
            "SELECT [GUID]=v.[GUIDvendor],[ID]=v.[VendorID],v.[Name],v.[City],v.[State],v.[Country] " &
            "FROM [dbo].[tbEDIPartner] p " &
            "LEFT JOIN [tbVendor] v ON v.[GUIDPartner]=p.[GUIDPartner] " &
            "WHERE p.[GUIDPartner]=@GUIDPartner AND NOT v.[GUIDvendor] IS NULL " &
            "ORDER BY v.[VendorID]")

        Dim CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartner", GUIDPartner)}, False)
        CMD.Connection = Session.Connections.ConnectionADODotNet

        Return Common.ReturnDataTable(CMD, "Data", False)

    End Function

    ' =================================================================================================
    ' PARTNER - WAREHOUSES
    ' =================================================================================================
    Private Function PartnerWarehouseDT(ByVal Session As ACCTivate.Session, ByVal GUIDPartner As String) As DataTable

        ' Warehouses link directly through tbWarehouse.GUIDPartner. Columns follow the
        ' GUID-then-ID order that lvwAssignments_Fill expects.
        Dim SQLText As String = (
            "SELECT [GUID]=w.[GUIDWarehouse],[ID]=w.[WarehouseID],w.[Description],w.[Name],w.[City],w.[State],w.[Country] " &
            "FROM [dbo].[tbEDIPartner] p " &
            "LEFT JOIN [tbWarehouse] w ON w.[GUIDPartner]=p.[GUIDPartner] " &
            "WHERE p.[GUIDPartner]=@GUIDPartner AND NOT w.[GUIDWarehouse] IS NULL " &
            "ORDER BY w.[WarehouseID]")

        Dim CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartner", GUIDPartner)}, False)
        CMD.Connection = Session.Connections.ConnectionADODotNet

        Return Common.ReturnDataTable(CMD, "Data", False)

    End Function

#End Region

#Region "EDI Partners - Load & Save"

    ' =================================================================================================
    ' CONFIG - LOAD ALL: partners, look-up lists and the logging level, then the first partner
    ' =================================================================================================
    Private Sub Config_LoadAll()
        Dim Session As ACCTivate.Session = m_EDI.Session

        ' The license flags decide which partner types the type combo offers, and the type that
        ' Partner_CreateNew gives new partners.
        m_EDIHasSalesLicense = Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.EDISales)
        m_EDIHasWarehouseLicense = Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.EDIWarehouse)

        ' m_System is the system partner. Its values appear in FTP_ShowGhosts' tips and are passed
        ' into each partner's mailbox path expansion.
        m_System = m_EDI.PartnerRecord_System()
        ' m_Partners is keyed by PartnerID. m_PartnerList holds the same objects and also receives
        ' new partners that are not yet saved.
        m_Partners = m_EDI.PartnerInfo("PartnerID", True)
        m_PartnerList = New ObservableCollection(Of EDIPartner)(m_Partners.Values)

        ' Look-up lists of "Display=Value" strings. The customer list is empty when there are more
        ' than 100 customers.
        m_WarehouseKV = KVList_Warehouse(Session)
        m_CustomerKV = KVList_Customer(Session)
        m_ProductClassKV = KVList_ProductClass(Session)
        m_ProductTypeKV = KVList_ProductType(Session)
        m_OrderWorkFlowStatus = KVList_OrderWorkFlowStatus(Session)
        m_CarrierKV = KVList_DefaultCarrier(Session)
        m_IssueTypeKV = KVList_IssueType(Session)
        m_IssueStatusKV = KVList_IssueStatus(Session)

        ' Only the licensed kinds of partner may be chosen.
        Dim PartnerTypes As New List(Of String)
        ' With neither license the type combo is empty; with one license it offers only that type.
        If m_EDIHasSalesLicense Then PartnerTypes.Add("Customer=C")
        If m_EDIHasWarehouseLicense Then PartnerTypes.Add("Warehouse=W")
        Combo_Fill(cboTradingPartnerType, PartnerTypes.ToArray)
        Combo_Fill(cboUsage, {"Production=P", "Test=T"})
        Combo_Fill(cboErrorLoggingLevel, {"Information=0", "Warnings=1", "Errors=2", "Crashes=3"})
        ' Remembered so Partner_SaveList can tell whether the user changed the level.
        m_ErrOption = Session.Company.GetOptionStr("EDI", "LoggingLevel")
        cboErrorLoggingLevel.SelectedValue = m_ErrOption

        ' A reload builds new partner objects, so the old reference is dropped before the list is
        ' refilled from m_PartnerList.
        m_CurrentPartner = Nothing
        lstPartners.DisplayMember = "PartnerID"
        lstPartners.Items.Clear()
        For Each Item As EDIPartner In m_PartnerList
            lstPartners.Items.Add(Item)
        Next
        ' The first partner is selected when any exist; an empty list leaves nothing selected.
        If lstPartners.Items.Count > 0 Then lstPartners.SelectedIndex = 0

    End Sub

    Private Sub Combo_Fill(ByVal Combo As ComboBox, ByVal Pairs() As String)
        ' Each pair is split at '=' into Key, which is shown, and Value, which is selected.
        ' Example: "Test=T" shows Test and gives SelectedValue "T".
        Combo.DataSource = (New DataTable).FromKeyValues(Pairs, "="c)
        Combo.DisplayMember = "Key"
        Combo.ValueMember = "Value"
    End Sub

    ' =================================================================================================
    ' CONFIG - SAVE ALL
    ' =================================================================================================
    Private Sub Config_SaveAll()
        ' The screen is copied into the current partner before saving. Partner_SaveList then saves
        ' its grids once more, writing the same values.
        Partner_FromScreen(m_CurrentPartner)
        Partner_SaveList(m_EDI.Session)
        ' The partner on screen stays selected after the reload.
        Dim PartnerID As String = If(m_CurrentPartner Is Nothing, "", m_CurrentPartner.PartnerID)
        Config_LoadAll()
        For i As Integer = 0 To lstPartners.Items.Count - 1
            ' Matches by PartnerID. With no match, such as a blank ID, the first partner set by
            ' Config_LoadAll stays selected; with duplicate IDs the last match wins.
            If DirectCast(lstPartners.Items(i), EDIPartner).PartnerID = PartnerID Then lstPartners.SelectedIndex = i
        Next
    End Sub

    ' =================================================================================================
    ' CONFIG - WHAT MAY BE CHANGED WHILE EDITING: a transaction's page only when the partner has it
    ' =================================================================================================
    Private Sub Config_EditModeOverrides()
        ' Every edit button and combo follows the form's edit mode; the partner type combo has its
        ' own rule in cboTradingPartnerType_SetEnabled.
        Dim Editing As Boolean = InEditMode()
        btnAddTran.Enabled = Editing
        btnRemoveTran.Enabled = Editing
        btnAddAssignment.Enabled = Editing
        btnRemoveAssignment.Enabled = Editing
        btnRemovePartner.Enabled = Editing
        cboErrorLoggingLevel.Enabled = Editing
        cboUsage.Enabled = Editing
        cboTradingPartnerType_SetEnabled()
        ' The caption and sample fields only show derived text, so they stay read-only in every
        ' mode.
        For Each Sample As TextBoxBase In {txtSelectedPartner, txtSampleIn, txtSampleOut, txtSampleCustOrder, txtSampleCustFA, txtSampleCustOrderAck, txtSampleASN, txtSampleCustInvoice, txtSampleCustReceivingAdvice, txtSampleWarehouseOrder, txtSampleWarehouseShipment}
            Sample.ReadOnly = True
        Next
        ' Without a partner the transaction pages keep whatever state they had.
        If m_CurrentPartner Is Nothing Then Exit Sub
        For Each TransactionID As String In TransactionType.SupportedTypes
            ' Example: in edit mode a partner with 850 but not 855 gets 850's box, fields and grid
            ' unlocked, while 855's stay locked. Outside edit mode all are locked. The sample at
            ' index 5 stays read-only from the loop above.
            Dim Has As Boolean = Editing AndAlso m_CurrentPartner.TransactionInfo.ContainsKey(TransactionID)
            Dim C() As Control = Transaction_Controls(TransactionID)
            C(1).Enabled = Has
            For i As Integer = 2 To 4
                DirectCast(C(i), TextBoxBase).ReadOnly = Not Has
            Next
            DirectCast(C(6), DataGridView).ReadOnly = Not Has
        Next
    End Sub

    ' =================================================================================================
    ' PARTNER - SHOW ON SCREEN
    ' =================================================================================================
    Private Sub Partner_Load(ByVal Partner As EDIPartner)
        ' Set for the whole fill so that Partner_FromScreen, if reached meanwhile, does nothing.
        ' The Finally clears it even when filling throws.
        m_LoadingPartner = True
        Try
            With Partner
                ' The read-only caption combines ID and name, e.g. "ABC - ABC Stores".
                txtSelectedPartner.Text = .PartnerID & " - " & .PartnerName
                txtPartnerID.Text = .PartnerID
                txtPartnerName.Text = .PartnerName
                txtPartnerIDQualifier.Text = .PartnerIDQualifier
                txtPartnerVendorID.Text = .PartnerVendorID
                txtOurID.Text = .OurID
                txtOurIDQualifier.Text = .OurIDQualifier
                cboTradingPartnerType.SelectedValue = .PartnerType
                cboUsage.SelectedValue = .Usage
                chkConsolidateShipments.Checked = .ConsolidateShipments
                ' CStr2 turns the stored interchange number into text for the box.
                txtICN.Text = CStr2(.ICN)
                txtPartnerMailBoxInPath.Text = .MailBoxInPath
                txtPartnerMailBoxInMask.Text = .MailBoxInFileMask
                txtPartnerMailBoxInExt.Text = .MailBoxInFileExt
                txtPartnerMailBoxOutPath.Text = .MailBoxOutPath
                txtPartnerMailBoxOutMask.Text = .MailBoxOutFileMask
                txtPartnerMailBoxOutExt.Text = .MailBoxOutFileExt
                chkFTPEnabled.Checked = .FTPEnabled
                txtFTPServiceProvider.Text = .FTPServiceProvider
                txtFTPUser.Text = .FTPUser
                txtFTPPassword.Text = .FTPPassword
                txtFTPServerIn.Text = .FTPServerIn
                txtFTPServerOut.Text = .FTPServerOut
            End With
            ' The partner's own option grid is filled without a transaction ID.
            dgv_Fill(dgvPartner)
            ' Every supported transaction page is filled. The flag is already set, so each
            ' Transaction_Load leaves edit-mode locking to the single call at the end.
            For Each TransactionID As String In TransactionType.SupportedTypes
                Transaction_Load(Partner, TransactionID)
            Next
            Partner_ShowSamples(Partner)
            Partner_ShowTips(Partner)
            ' The assignment list is reread from the database for this partner; it stays empty for
            ' a partner that is not yet saved.
            lvwAssignments_Fill()
        Finally
            m_LoadingPartner = False
        End Try
        ' Runs once after the flag is cleared, so locking reflects the fully loaded partner.
        Config_EditModeOverrides()
    End Sub

    ' =================================================================================================
    ' PARTNER - TAKE FROM SCREEN
    ' =================================================================================================
    Private Sub Partner_FromScreen(ByVal Partner As EDIPartner)
        ' Skipped while a partner is being shown, so a half-filled screen is never written into a
        ' partner.
        If Partner Is Nothing OrElse m_LoadingPartner Then Exit Sub
        With Partner
            .PartnerID = txtPartnerID.Text.Trim
            .PartnerName = txtPartnerName.Text.Trim
            .PartnerIDQualifier = txtPartnerIDQualifier.Text.Trim
            .PartnerVendorID = txtPartnerVendorID.Text.Trim
            .OurID = txtOurID.Text.Trim
            .OurIDQualifier = txtOurIDQualifier.Text.Trim
            ' A combo with no selection keeps the partner's current type or usage instead of
            ' blanking it.
            If cboTradingPartnerType.SelectedValue IsNot Nothing Then .PartnerType = CStr2(cboTradingPartnerType.SelectedValue)
            If cboUsage.SelectedValue IsNot Nothing Then .Usage = CStr2(cboUsage.SelectedValue)
            .ConsolidateShipments = chkConsolidateShipments.Checked
            .MailBoxInPath = txtPartnerMailBoxInPath.Text.Trim
            .MailBoxInFileMask = txtPartnerMailBoxInMask.Text.Trim
            .MailBoxInFileExt = txtPartnerMailBoxInExt.Text.Trim
            .MailBoxOutPath = txtPartnerMailBoxOutPath.Text.Trim
            .MailBoxOutFileMask = txtPartnerMailBoxOutMask.Text.Trim
            .MailBoxOutFileExt = txtPartnerMailBoxOutExt.Text.Trim
            .FTPEnabled = chkFTPEnabled.Checked
            .FTPServiceProvider = txtFTPServiceProvider.Text.Trim
            .FTPUser = txtFTPUser.Text.Trim
            ' The password is stored as typed, unlike the other fields, so leading or trailing
            ' spaces stay part of it.
            .FTPPassword = txtFTPPassword.Text
            .FTPServerIn = txtFTPServerIn.Text.Trim
            .FTPServerOut = txtFTPServerOut.Text.Trim
        End With
        ' Only transactions the partner has are copied; the controls of other types hold nothing
        ' for it.
        For Each TransactionID As String In Partner.TransactionInfo.Keys
            Dim C() As Control = Transaction_Controls(TransactionID)
            With Partner.TransactionInfo(TransactionID)
                .Enabled = DirectCast(C(1), CheckBox).Checked
                .MailBoxPath = C(2).Text.Trim
                .MailBoxFileMask = C(3).Text.Trim
                .MailBoxFileExt = C(4).Text.Trim
            End With
        Next
        ' Grid edits are written into the option tables last.
        Partner_SaveOptions(Partner)
    End Sub

    Private Sub Partner_ShowSamples(ByVal Partner As EDIPartner)
        ' The samples show the in and out mailbox paths as the partner expands them together with
        ' the system partner, so empty fields show what will actually be used.
        txtSampleIn.Text = Partner.MailBoxInExpanded(m_EDI, m_System)
        txtSampleOut.Text = Partner.MailBoxOutExpanded(m_EDI, "00000000", m_System)
        ' Each transaction's expanded path goes into its page's sample box, at index 5 of
        ' Transaction_Controls.
        For Each TransactionID As String In Partner.TransactionInfo.Keys
            Transaction_Controls(TransactionID)(5).Text = Partner.TransactionInfo(TransactionID).MailBoxExpanded(m_EDI, Partner, m_System, True)
        Next
    End Sub

    ' =================================================================================================
    ' PARTNER - TIPS: the system partner holds the defaults, the others may leave fields to it
    ' =================================================================================================
    Private Sub Partner_ShowTips(ByVal Partner As EDIPartner)
        ' The system partner's tips describe defaults; other partners' tips describe values they
        ' may leave empty.
        Dim IsSystem As Boolean = Partner.IsSystemPartner
        Tip.SetToolTip(chkFTPEnabled, If(IsSystem, TIP_ENABLEFTP_SYSTEM, TIP_ENABLEFTP_PARTNER))
        For Each Path As Control In {txtPartnerMailBoxInPath, txtPartnerMailBoxOutPath, txtCustOrdersMailBoxPath, txtCustFAMailBoxPath, txtCustOrderAckPath, txtASNMailBoxPath, txtCustInvoiceMailBoxPath, txtCustReceivingAdvicePath, txtWarehouseOrderMailboxPath, txtWHShipmentMailBoxPath}
            Tip.SetToolTip(Path, If(IsSystem, TIP_MAILBOXPATH_SYSTEM, TIP_MAILBOXPATH))
        Next
        ' These masks belong to inbound files (the partner's in mailbox, 850 and 945); the next
        ' group belongs to outbound ones.
        For Each Mask As Control In {txtPartnerMailBoxInMask, txtCustOrdersMailBoxMask, txtWHShipmentMailBoxMask}
            Tip.SetToolTip(Mask, TIP_MAILBOXINMASK)
        Next
        For Each Mask As Control In {txtPartnerMailBoxOutMask, txtCustFAMailBoxMask, txtCustOrderAckMask, txtASNMailBoxMask, txtCustInvoiceMailBoxMask, txtCustReceivingAdviceMask, txtWarehouseOrderMailboxMask}
            Tip.SetToolTip(Mask, TIP_MAILBOXOUTMASK)
        Next
        ' The FTP tips depend on which fields are empty, so they are set here after the fields are
        ' filled.
        FTP_ShowGhosts()
    End Sub

    ' =================================================================================================
    ' FTP - an empty field of a partner uses the <system> value, which its tip then shows
    ' =================================================================================================
    Private Sub FTP_ShowGhosts()
        ' A normal partner's empty FTP field gets a tip naming the system value it will use. A
        ' filled field, or any field of the system partner, gets its ordinary tip, which is empty
        ' for user and password.
        If m_CurrentPartner Is Nothing Then Exit Sub
        Dim IsSystem As Boolean = m_CurrentPartner.IsSystemPartner
        Tip.SetToolTip(txtFTPServiceProvider, If(IsSystem OrElse txtFTPServiceProvider.Text.IsNotEmpty, GHOST_FTPPROVIDER, GHOST_USING.FormatWith(m_System.FTPServiceProvider)))
        Tip.SetToolTip(txtFTPUser, If(IsSystem OrElse txtFTPUser.Text.IsNotEmpty, "", GHOST_USING.FormatWith(m_System.FTPUser)))
        ' The system password is shown only as asterisks of the same length; a six-character
        ' password shows as ******.
        Tip.SetToolTip(txtFTPPassword, If(IsSystem OrElse txtFTPPassword.Text.IsNotEmpty, "", GHOST_USING.FormatWith(New String("*"c, m_System.FTPPassword.Length))))
        Tip.SetToolTip(txtFTPServerIn, If(IsSystem OrElse txtFTPServerIn.Text.IsNotEmpty, TIP_FTPSERVER.FormatWith("In"), GHOST_USING.FormatWith(m_System.FTPServerIn)))
        Tip.SetToolTip(txtFTPServerOut, If(IsSystem OrElse txtFTPServerOut.Text.IsNotEmpty, TIP_FTPSERVER.FormatWith("Out"), GHOST_USING.FormatWith(m_System.FTPServerOut)))
    End Sub

    ''' <summary>
    ''' FTP-related messages use the same title and exclamation icon as the rest of the screen.
    ''' </summary>
    Private Sub FTPMessage(ByVal Message As String)
        MessageBox.Show(Message, TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ' =================================================================================================
    ' PARTNER - NEW OR COPY
    ' =================================================================================================
    Private Sub Partner_CreateNew(ByVal IsCopy As Boolean)
        ' Saves the screen into the partner being left, so its edits are not lost when the
        ' selection moves.
        Partner_FromScreen(m_CurrentPartner)
        ' A copy is made only from a normal partner; copying the system partner, or having no
        ' partner, gives a new partner built from m_System alone.
        Dim Partner As EDIPartner = If(IsCopy AndAlso m_CurrentPartner IsNot Nothing AndAlso Not m_CurrentPartner.IsSystemPartner,
                                       New EDIPartner(m_System, m_CurrentPartner, m_EDI.Session.User.CompanyID),
                                       New EDIPartner(m_System))
        ' With only the warehouse license, "W" is the only type the combo offers, so new partners
        ' start as warehouse partners.
        If Not m_EDIHasSalesLicense AndAlso m_EDIHasWarehouseLicense Then Partner.PartnerType = "W"
        ' Added to m_PartnerList, which Partner_SaveList saves, but not to m_Partners.
        m_PartnerList.Add(Partner)
        ' ListBox.Items.Add returns the new item's index, which selects the new partner at once.
        lstPartners.SelectedIndex = lstPartners.Items.Add(Partner)
    End Sub

    ' =================================================================================================
    ' PARTNER - REMOVE: only a partner that no customer, warehouse or document uses
    ' =================================================================================================
    Private Sub Partner_Remove()
        ' A partner for which HasTransactions is true is refused before any confirmation.
        If m_CurrentPartner.HasTransactions Then
            MessageBox.Show("{0} is in use and cannot be removed.".FormatWith(m_CurrentPartner.PartnerID), TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If DialogResult.OK <> MessageBox.Show(MSG_SETTING_WILLUPDATENOW, TITLE_EDI_CONFIG, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) Then Exit Sub

        ' A partner whose GUID is still empty has nothing stored, so only the in-memory lists are
        ' updated.
        If Not m_CurrentPartner.GUIDPartner.Equals(Guid.Empty) Then
            ' Deletes from children to parent: transaction options, transactions, partner options,
            ' then the partner row, in one batch.
            Dim SQLText As String = (
                "DELETE FROM [dbo].[tbEDIPartnerTransactionOption] WHERE [GUIDPartnerTransaction] IN(SELECT [GUIDPartnerTransaction] FROM [dbo].[tbEDIPartnerTransaction] WHERE [GUIDPartner]=@GUIDPartner);" &
                "DELETE FROM [dbo].[tbEDIPartnerTransaction] WHERE [GUIDPartner]=@GUIDPartner;" &
                "DELETE FROM [dbo].[tbEDIPartnerOption] WHERE [GUIDPartner]=@GUIDPartner;" &
                "DELETE FROM [dbo].[tbEDIPartner] WHERE [GUIDPartner]=@GUIDPartner;")
            Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartner", m_CurrentPartner.GUIDPartner)}, False)
                CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                CMD.ExecuteNonQuery()
            End Using
        End If

        ' m_CurrentPartner is cleared before the list item goes, so it never refers to a partner
        ' that is no longer listed.
        Dim Removed As EDIPartner = m_CurrentPartner
        m_CurrentPartner = Nothing
        m_PartnerList.Remove(Removed)
        ' Partners added this session were never put in m_Partners, hence the key check.
        If m_Partners.ContainsKey(Removed.PartnerID) Then m_Partners.Remove(Removed.PartnerID)
        lstPartners.Items.Remove(Removed)
        ' The first remaining partner is selected; with none left, nothing is.
        If lstPartners.Items.Count > 0 Then lstPartners.SelectedIndex = 0
    End Sub

#End Region

#Region "EDI Transactions - Pages"

    ''' <summary>
    ''' A transaction's page, its Enabled box, path, mask and extension fields, sample and grid.
    ''' </summary>
    Private Function Transaction_Controls(ByVal TransactionID As String) As Control()
        ' Any ID not matched below, including 945, gets the 945 controls. Callers index the array
        ' by position, so the order must stay as listed.
        Select Case TransactionID
            Case "850" : Return {page850PO, chkCustOrdersEnabled, txtCustOrdersMailBoxPath, txtCustOrdersMailBoxMask, txtCustOrdersMailBoxExt, txtSampleCustOrder, dgv850}
            Case "997" : Return {page997FA, chkCustFAEnabled, txtCustFAMailBoxPath, txtCustFAMailBoxMask, txtCustFAMailBoxExt, txtSampleCustFA, dgv997}
            Case "855" : Return {page855CustOrderAck, chkCustOrderAckEnabled, txtCustOrderAckPath, txtCustOrderAckMask, txtCustOrderAckExt, txtSampleCustOrderAck, dgv855}
            Case "856" : Return {page856Shipment, chkASNEnabled, txtASNMailBoxPath, txtASNMailBoxMask, txtASNMailBoxEXT, txtSampleASN, dgv856}
            Case "810" : Return {page810Invoice, chkCustInvoiceEnabled, txtCustInvoiceMailBoxPath, txtCustInvoiceMailBoxMask, txtCustInvoiceMailBoxExt, txtSampleCustInvoice, dgv810}
            Case "861" : Return {page861CustReceivingAdvice, chkCustReceivingAdviceEnabled, txtCustReceivingAdvicePath, txtCustReceivingAdviceMask, txtCustReceivingAdviceExt, txtSampleCustReceivingAdvice, dgv861}
            Case "940" : Return {page940Order, chkWarehouseOrderEnabled, txtWarehouseOrderMailboxPath, txtWarehouseOrderMailboxMask, txtWarehouseOrderMailboxExt, txtSampleWarehouseOrder, dgv940}
            Case Else : Return {page945Shipment, chkWarehouseShipEnabled, txtWHShipmentMailBoxPath, txtWHShipmentMailBoxMask, txtWHShipmentMailBoxExt, txtSampleWarehouseShipment, dgv945}
        End Select
    End Function

    ''' <summary>
    ''' Shows the partner's settings of one transaction; a transaction it lacks shows empty.
    ''' </summary>
    Private Sub Transaction_Load(ByVal Partner As EDIPartner, ByVal TransactionID As String)
        ' Saves and restores m_LoadingPartner, so it works both inside Partner_Load and alone
        ' after a transaction is added or removed.
        Dim C() As Control = Transaction_Controls(TransactionID)
        Dim Has As Boolean = Partner.TransactionInfo.ContainsKey(TransactionID)
        Dim WasLoading As Boolean = m_LoadingPartner
        m_LoadingPartner = True
        ' A transaction the partner lacks shows unchecked, with empty path, mask, extension and
        ' sample.
        DirectCast(C(1), CheckBox).Checked = Has AndAlso Partner.TransactionInfo(TransactionID).Enabled
        C(2).Text = If(Has, Partner.TransactionInfo(TransactionID).MailBoxPath, "")
        C(3).Text = If(Has, Partner.TransactionInfo(TransactionID).MailBoxFileMask, "")
        C(4).Text = If(Has, Partner.TransactionInfo(TransactionID).MailBoxFileExt, "")
        C(5).Text = If(Has, Partner.TransactionInfo(TransactionID).MailBoxExpanded(m_EDI, Partner, m_System, True), "")
        If Has Then
            ' The grid is filled only when the partner has the transaction; otherwise its columns
            ' are dropped. With no columns, dgv_Save skips the grid because it has fewer than two.
            dgv_Fill(DirectCast(C(6), DataGridViewAcct), TransactionID)
        Else
            DirectCast(C(6), DataGridView).Columns.Clear()
        End If
        m_LoadingPartner = WasLoading
        ' When called alone, edit-mode locking is refreshed at once; inside Partner_Load,
        ' Partner_Load's own final call does it.
        If Not WasLoading Then Config_EditModeOverrides()
    End Sub

    ''' <summary>
    ''' The per-page loaders are what the add and remove handlers call after TransactionInfo
    ''' changes; each forwards its fixed ID.
    ''' </summary>
    Private Sub page810Invoice_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "810")
    End Sub

    Private Sub page850PO_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "850")
    End Sub

    Private Sub page855CustOrderAck_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "855")
    End Sub

    Private Sub page856Shipment_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "856")
    End Sub

    Private Sub page861CustReceivingAdvice_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "861")
    End Sub

    Private Sub page940Order_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "940")
    End Sub

    Private Sub page945Shipment_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "945")
    End Sub

    Private Sub page997FA_Load(ByVal Partner As EDIPartner)
        Transaction_Load(Partner, "997")
    End Sub

    ''' <summary>
    ''' Writes a grid's rows into the options of the partner, or of one of its transactions. Rows
    ''' without a key are left out.
    ''' </summary>
    Private Sub dgv_Save(ByVal Grid As DataGridView, ByVal Partner As EDIPartner, ByVal TransactionID As String)
        ' A transaction grid is ignored when the partner does not have that transaction.
        If TransactionID.IsNotEmpty AndAlso Not Partner.TransactionInfo.ContainsKey(TransactionID) Then Exit Sub
        ' The system partner's own options grid is never written back.
        If TransactionID.IsEmpty AndAlso Partner.IsSystemPartner Then Exit Sub
        ' A grid with fewer than two columns, such as one cleared by Transaction_Load, has no key
        ' and value to read.
        If Grid.Columns.Count < 2 Then Exit Sub
        ' Commits a cell still being edited, so its value is read below.
        Grid.EndEdit()
        ' Rows are written straight into the partner's or the transaction's Options table. Keys
        ' are added or overwritten; a key no longer in the grid stays in the table.
        Dim HT As Hashtable = If(TransactionID.IsEmpty, Partner.Options, Partner.TransactionInfo(TransactionID).Options)
        For Each Row As DataGridViewRow In Grid.Rows
            Dim Key As String = CStr2(Row.Cells(0).Value)
            ' The new-row placeholder and rows with an empty key are skipped.
            If Row.IsNewRow OrElse Key.IsEmpty Then Continue For
            ' With duplicate keys, the last row wins.
            HT(Key) = CStr2(Row.Cells(1).Value)
        Next
    End Sub

#End Region

#Region "EDI Assignments - List"

    ' =================================================================================================
    ' PARTNER - ADD OR REMOVE A CUSTOMER (WAREHOUSE FOR A WAREHOUSE PARTNER)
    ' =================================================================================================
    Private Sub Partner_Assignment(ByVal sender As Object, ByVal Partner As EDIPartner)
        ' Warehouse partners are linked to warehouses; every other type is linked to customers.
        Dim IsWarehouse As Boolean = (Partner.PartnerType = "W")
        ' Links are stored by partner GUID, so a partner without one cannot be assigned anything
        ' yet.
        If Partner.GUIDPartner.Equals(Guid.Empty) Then
            MessageBox.Show("The partner must first be saved.", TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf sender Is btnAddAssignment Then
            ' The add button opens a popup of warehouses or customers below itself, and the chosen
            ' item goes to the matching Select handler. With over 100 customers, m_CustomerKV is
            ' empty.
            Common.PopupMenu(sender, If(IsWarehouse, m_WarehouseKV, m_CustomerKV), btnAddAssignment, 0, btnAddAssignment.Size.Height,
                             If(IsWarehouse, New EventHandler(AddressOf Partner_WarehouseSelect), New EventHandler(AddressOf Partner_CustomerSelect)))
        ElseIf lvwAssignments.SelectedItems.Count > 0 Then
            ' The tag is the GUID that lvwAssignments_Fill stored from column 0.
            Dim GUID As String = CStr2(lvwAssignments.SelectedItems(0).Tag)
            ' Assigning the row to an empty partner GUID ends the link, after the usual
            ' confirmation.
            If IsWarehouse Then Partner_WarehouseAssign("", GUID) Else Partner_CustomerAssign("", GUID)
        End If
    End Sub

    ' =================================================================================================
    ' PARTNER - LIST ITS CUSTOMERS (WAREHOUSES)
    ' =================================================================================================
    Private Sub lvwAssignments_Fill()
        lvwAssignments.Items.Clear()
        lvwAssignments.Columns.Clear()
        ' The list stays empty, with no columns, when no partner is shown or the partner is
        ' unsaved.
        If m_CurrentPartner Is Nothing OrElse m_CurrentPartner.GUIDPartner.Equals(Guid.Empty) Then Exit Sub

        ' The same "W" test as Partner_Assignment picks warehouses or customers, so the list
        ' matches what the buttons change.
        Dim Data As DataTable = If(m_CurrentPartner.PartnerType = "W",
                                   PartnerWarehouseDT(m_EDI.Session, m_CurrentPartner.GUIDPartnerAsString),
                                   PartnerCustomerDT(m_EDI.Session, m_CurrentPartner.GUIDPartnerAsString))
        lvwAssignments.View = View.Details
        ' Column 0, the GUID, gets no header; every later column becomes a 90-pixel header.
        For i As Integer = 1 To Data.Columns.Count - 1
            lvwAssignments.Columns.Add(Data.Columns(i).ColumnName, 90)
        Next
        For Each Row As DataRow In Data.Rows
            ' The ID column is the item text, later columns are subitems in the same order as the
            ' headers, and the GUID is kept in Tag.
            Dim Item As New ListViewItem(CStr2(Row(1)))
            For i As Integer = 2 To Data.Columns.Count - 1
                Item.SubItems.Add(CStr2(Row(i)))
            Next
            Item.Tag = CStr2(Row(0))
            lvwAssignments.Items.Add(Item)
        Next
    End Sub

#End Region

#Region "Key/Value Lists"

    Private Function KVList_DefaultCarrier(ByVal Session As ACCTivate.Session) As String()
        ' Each carrier shows as "code - description", or "<no description>" when the description
        ' is NULL; the value is the carrier code.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[Carrier] + ' - ' + COALESCE([Description],'<no description>'),[Value]=[Carrier] FROM [dbo].[tbCarrier] ORDER BY [Carrier]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_InvoiceSelection() As String()
        ' A fixed list; like every list here, each entry is "Display=Value".
        Return New String() {"EDI Only=E", "Include All=A"}
    End Function

    Private Function KVList_IssueStatus(ByVal Session As ACCTivate.Session, Optional ByVal IssueTypeCode As String = "") As String()
        Dim SQLText As String = ""

        ' With no issue type, every status code is listed, plus a "<not set>" entry with a NULL
        ' value, sorted by display text.
        If IssueTypeCode.IsEmpty() Then
            SQLText = "SELECT [Key]=[StatusCode] + ' (' + [Description] + ')',[Value]=[GUIDStatusCode] FROM [dbo].[tbIssueStatusCode] UNION ALL SELECT  [Key]='<not set>' ,[Value]=NULL ORDER BY [Key]"
        Else
            ' With an issue type, only active statuses linked to it are listed, in the link's
            ' sequence order and then by description, with no "<not set>" entry. Single quotes in
            ' the code are doubled before it is placed in the text.
            SQLText = (
                "SELECT [Key]=s.[StatusCode] + ' (' + s.[Description] + ')',[Value]=s.[GUIDStatusCode] " &
                "FROM [dbo].[tbIssueStatusCode] s " &
                "INNER JOIN [dbo].[tbIssueTypeStatusXref] x ON s.[GUIDStatusCode]=x.[GUIDStatusCode] " &
                "WHERE s.[Active]<>0" & " AND x.[GUIDIssueType]='{0}'".FormatWith(IssueTypeCode.Replace("'", "''")) &
                " ORDER BY x.[Sequence],s.[Description]")
        End If

        Return Session.Connections.ReturnDataTable(SQLText, "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_IssueType(ByVal Session As ACCTivate.Session) As String()
        ' Issue types include a "<not set>" entry with a NULL value, sorted by display text with
        ' the rest.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[IssueType] + ' (' + [Description] + ')',[Value]=[GUIDIssueType] FROM [dbo].[tbIssueType] UNION ALL SELECT  [Key]='<not set>' ,[Value]=NULL ORDER BY [Key]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_OrderStatus() As String()
        Return New String() {"Booked=B", "Scheduled=S"}
    End Function

    Private Function KVList_OrderWorkFlowStatus(ByVal Session As ACCTivate.Session) As String()
        ' Work-flow statuses show as "description (abbreviation)" and include a "<not set>" entry
        ' with a NULL value.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[Description] + ' (' + [Abbreviation] + ')',[Value]=[GUIDOrderWorkFlowStatus] FROM [dbo].[tbOrderWorkFlowStatus] UNION ALL SELECT  [Key]='<not set>' ,[Value]=NULL ORDER BY [Key]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_PackagingOption() As String()
        ' A fixed list of packaging choices.
        Return New String() {"Automatic=A", "Single Carton=1", "No Auto Packaging=N"}
    End Function

    Private Function KVList_ProductControlType() As String()
        ' A fixed list of product control types.
        Return New String() {"Serial Numbered=#", "Lot Numbered=L", "Number When Invoiced=N", "Standard=S"}
    End Function

    Private Function KVList_ProductCostMethod() As String()
        Return New String() {"Average=A", "Actual=C", "FIFO=F", "LIFO=L", "Standard=S"}
    End Function

    Private Function KVList_ProductType(ByVal Session As ACCTivate.Session) As String()
        ' Only active product types are listed; the display text is the description and the value
        ' is the type code.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[Description],[Value]=[ProductType] FROM [dbo].[tbProductType] WHERE [Active]=1 ORDER BY [Key]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_ShipmentStructure() As String()
        ' A fixed list whose values are four-character codes.
        Return New String() {"Pick & Pack (SOPI)=0001", "Standard Pack (SOIP)=0002", "No Pack (SOI)=0004"}
    End Function

    Private Function KVList_TrueFalse() As String()
        ' Values are the texts "True" and "False", not booleans.
        Return New String() {"True=True", "False=False"}
    End Function

    Private Function KVList_ProductClass(ByVal Session As ACCTivate.Session) As String()
        ' Product classes show as "ID - description" and carry the class GUID as their value.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[ProductClassID] + ' - ' + [Description],[Value]=[GUIDProductClass] FROM [dbo].[tbProductClass] ORDER BY [ProductClassID]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_Customer(ByVal Session As ACCTivate.Session) As String()
        ' The full customer list is built only for 100 customers or fewer; above that an empty
        ' list is returned, so the assignment popup offers nothing. CInt2 is given 0 as its
        ' fallback.
        If Common.CInt2(Session.Connections.ReturnValue("SELECT COUNT([CustID]) FROM [tbCustomer]", Nothing), 0) <= 100 Then
            Return Session.Connections.ReturnDataTable("SELECT [Key]=[CustID] + ' - ' + [CompanyName],[Value]=[GUIDCustomer] FROM [dbo].[tbCustomer] ORDER BY [CustID]", "Data", False).ToKeyValueArray("="c)
        Else
            Return New String() {}
        End If
    End Function

    Private Function KVList_Warehouse(ByVal Session As ACCTivate.Session) As String()
        ' Warehouses show as "ID - description" and carry the warehouse GUID as their value, which
        ' Partner_WarehouseAssign matches on.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[WarehouseID] + ' - ' + [Description],[Value]=[GUIDWarehouse] FROM [dbo].[tbWarehouse] ORDER BY [WarehouseID]", "Data", False).ToKeyValueArray("="c)
    End Function

#End Region

End Class

End Namespace
