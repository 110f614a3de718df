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

    Public Delegate Sub dgv_ColumnChangeDelegate(ByVal Grid As DataGridView, ByVal Row As Integer, ByVal Column As Integer, ByVal DefaultValue As String)

    ' =================================================================================================
    ' PARTNER - SAVE LIST - WE JUST MAKE SURE THAT ALL OPTIONS ARE WRITTEN
    ' =================================================================================================
    Private Sub Partner_SaveList(ByVal Session As ACCTivate.Session)

        ' The selected partner's grids are copied into its object before the loop, so on-screen
        ' edits for that partner are saved with the others. No other partner's values are on
        ' screen.
        Partner_SaveOptions(m_CurrentPartner)

        For Each Item As EDIPartner In m_PartnerList
            Item.SaveItem(Session)
        Next

        Dim selectedErrOption As String = CStr2(cboErrorLoggingLevel.SelectedValue)

        ' The logging level is written only when it differs from m_ErrOption, so an unchanged
        ' choice causes no write.
        If m_ErrOption.IsNotEqual(selectedErrOption, True) Then Session.Company.SetOption("EDI", "LoggingLevel", selectedErrOption)

    End Sub

    ' =================================================================================================
    ' PARTNER - SAVE OPTIONS FOR SELECTED PARTNER
    ' =================================================================================================
    Private Sub Partner_SaveOptions(ByVal Partner As EDIPartner)

        If (Partner Is Nothing) Then Exit Sub

        ' Type "W" partners save only the 940 and 945 grids. Other partners save the 810, 997,
        ' 850, 855, 856 and 861 grids. The other group's grids are never written for that partner.
        If Partner.PartnerType.Equals("W") Then ' PARTNER - WAREX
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

        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If (ToolItem Is Nothing) Then Exit Sub

        Try
            ' The menu item's Tag carries the transaction type code, which is also the
            ' TransactionInfo key.
            Dim EDIType As String = CStr(ToolItem.Tag)

            ' Partner_TransactionList with ExistingItems False leaves out types already in
            ' TransactionInfo. That keeps this key unique when the menu is built from that list.
            m_CurrentPartner.TransactionInfo.Add(EDIType, New EDITransaction(m_CurrentPartner, EDIType, m_EDI.Session.User.CompanyID))

            ' Only the page for the added type is reloaded. A tag outside these cases reloads no
            ' page.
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
            ex.SimpleStack.DebugPrint

            ' Rethrown after printing, so the caller still sees the original exception.
            Throw
        End Try

    End Sub


    ' =================================================================================================
    ' PARTNER - TRANSACTION LIST
    ' =================================================================================================
    Private Function Partner_TransactionList(ByVal Partner As EDIPartner, ByVal ExistingItems As Boolean) As Hashtable
        Dim RetVal = New Hashtable()

        ' The NCR option decides which type list limits new transactions.
        Dim IsNCRPartner = Partner.Option_IsTrue("NCR")
        Dim IsWarehouse = (Partner.PartnerType = "W")
        Dim Include = False

        For Each Item In TransactionType.SupportedTypes
            Include = False

            ' The removal list applies no NCR or warehouse filter, so any type already on the
            ' partner can be removed.
            If ExistingItems Then
                Include = Partner.TransactionInfo.ContainsKey(Item)
            Else
                Include = Not Partner.TransactionInfo.ContainsKey(Item)

                ' A new type must also be in NCRTypes or NonNCRTypes, depending on the partner's
                ' NCR option, and in WarehouseTypes exactly when the partner is type "W". For
                ' example, a "W" partner without NCR is offered only types that are in both
                ' NonNCRTypes and WarehouseTypes.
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

            ' Each key is the display name and each value is the type code. Hashtable.Add throws
            ' if two supported types share a display name.
            If Include Then RetVal.Add(TransactionTypeName.Item(Item), Item)
        Next

        ' On an empty list the message pops up under btnAddTran for both the add and remove lists.
        ' The caller still gets the empty table.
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

            ' Option rows are deleted before their parent transaction row, in one batch. This
            ' takes effect at once, apart from Save, which is why the user confirms first.
            Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartnerTransaction", CType(m_CurrentPartner.TransactionInfo(ToolItem.Tag.ToString()), EDITransaction).GUIDPartnerTransaction)}, False)
                CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                CMD.ExecuteNonQuery()
            End Using

            ' OTHERWISE IT WILL RELOAD THE ITEM FROM THE SERVER
            m_CurrentPartner.TransactionInfo.Remove(ToolItem.Tag.ToString())

            ' The page is reloaded after the in-memory entry is gone, so it shows the type as
            ' removed.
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
    ''' ByRef lets a handler hand the chosen customer back to the caller.
    ''' </summary>
    Public Delegate Sub CustomerLookupEventHandler(ByRef GUIDCustomer As String)

    ' =================================================================================================
    ' PARTNER - CUSTOMER ASSIGN
    ' =================================================================================================
    Private Sub Partner_CustomerAssign(ByVal GUIDPartner As String, ByVal GUIDCustomer As String)

        ' An empty customer is rejected before the confirmation prompt, so nothing is written.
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

                Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText, New SqlParameter() {New SqlParameter("@GUIDPartner", Common.NullIf(GUIDPartner, "")), New SqlParameter("@GUIDCustomer", GUIDCustomer)}, False)
                    CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                    CMD.ExecuteNonQuery()

                    ' The list is refilled after the update so it shows the new link.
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
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If ToolItem Is Nothing Then Exit Sub

        ' The tag holds the customer's GUID or, in VELVATRA mode, possibly its ID.
        Partner_CustomerAssign(m_CurrentPartner.GUIDPartnerAsString, ToolItem.Tag.ToString())

    End Sub

    ' =================================================================================================
    ' PARTNER - WAREHOUSE ASSIGN
    ' =================================================================================================
    Private Sub Partner_WarehouseAssign(ByVal GUIDPartner As String, ByVal GUIDWarehouse As String)

        If GUIDWarehouse.IsEmpty() Then
            MessageBox.Show("Invalid Warehouse.", TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' CONFIRM
            If DialogResult.OK <> MessageBox.Show(MSG_SETTING_WILLUPDATENOW, TITLE_EDI_CONFIG, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) Then Exit Sub

            Try
                ' Warehouses are matched only by GUIDWarehouse. Unlike customers, there is no ID
                ' fallback.
                Using CMD As SqlCommand = Common.SQLCommand_CreateWithParameters("UPDATE [tbWarehouse] SET [GUIDPartner]=@GUIDPartner WHERE [GUIDWarehouse]=@GUIDWarehouse", New SqlParameter() {New SqlParameter("@GUIDPartner", Common.NullIf(GUIDPartner, "")), New SqlParameter("@GUIDWarehouse", GUIDWarehouse)}, False)
                    CMD.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                    CMD.ExecuteNonQuery()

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
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)

        If ToolItem Is Nothing Then Exit Sub

        Partner_WarehouseAssign(m_CurrentPartner.GUIDPartnerAsString, ToolItem.Tag.ToString())

    End Sub

    ' =================================================================================================
    ' PARTNER - CUSTOMERS
    ' =================================================================================================
    Private Function PartnerCustomerDT(ByVal Session As ACCTivate.Session, ByVal GUIDPartner As String) As DataTable

        Try
            ' The NOT NULL filter makes the LEFT JOINs act as inner joins. A partner with no
            ' linked customers, or an unknown partner, gives an empty table. Customers link
            ' through tbCustomerInfo, not tbCustomer.
            Dim CMD As SqlCommand = Common.SQLCommand_CreateWithParameters(
                "SELECT [GUID]=c.[GUIDCustomer],[ID]=c.[CustId],c.[CompanyName],c.[Name],c.[City],c.[State],c.[Country] " &
                "FROM [dbo].[tbEDIPartner] p " &
                "LEFT JOIN [tbCustomerInfo] ci ON ci.[GUIDPartner]=p.[GUIDPartner] " &
                "LEFT JOIN [tbCustomer] c ON c.[GUIDCustomer]=ci.[GUIDCustomer] " &
                "WHERE p.[GUIDPartner]=@GUIDPartner AND NOT c.[GUIDCustomer] IS NULL " &
                "ORDER BY c.[CustId]", New SqlParameter() {New SqlParameter("@GUIDPartner", GUIDPartner)}, False)

            CMD.Connection = Session.Connections.ConnectionADODotNet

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

        ' Vendors link directly through tbVendor.GUIDPartner. A partner with none gives an empty
        ' table.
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

        ' Same shape as the vendor query, with warehouses linked through tbWarehouse.GUIDPartner.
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

#Region "Key/Value Lists"

    Private Function KVList_DefaultCarrier(ByVal Session As ACCTivate.Session) As String()
        ' Each row becomes "Key=Value". A carrier X1 with no description gives "X1 - <no
        ' description>=X1".
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[Carrier] + ' - ' + COALESCE([Description],'<no description>'),[Value]=[Carrier] FROM [dbo].[tbCarrier] ORDER BY [Carrier]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_InvoiceSelection() As String()
        Return New String() {"EDI Only=E", "Include All=A"}
    End Function

    Private Function KVList_IssueStatus(ByVal Session As ACCTivate.Session, Optional ByVal IssueTypeCode As String = "") As String()
        Dim SQLText As String = ""

        If IssueTypeCode.IsEmpty() Then
            ' The '<not set>' row with a NULL value lets the user choose no status. With default
            ' SQL Server settings a NULL Description makes the whole Key NULL.
            SQLText = "SELECT [Key]=[StatusCode] + ' (' + [Description] + ')',[Value]=[GUIDStatusCode] FROM [dbo].[tbIssueStatusCode] UNION ALL SELECT  [Key]='<not set>' ,[Value]=NULL ORDER BY [Key]"
        Else
            ' When an issue type is given, only active statuses cross-referenced to that type are
            ' listed, in their Sequence order, with no '<not set>' row. Single quotes are doubled
            ' so the value stays inside the string literal.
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
        ' As with statuses, '<not set>' with a NULL value is sorted in with the other keys.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[IssueType] + ' (' + [Description] + ')',[Value]=[GUIDIssueType] FROM [dbo].[tbIssueType] UNION ALL SELECT  [Key]='<not set>' ,[Value]=NULL ORDER BY [Key]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_OrderStatus() As String()
        Return New String() {"Booked=B", "Scheduled=S"}
    End Function

    Private Function KVList_OrderWorkFlowStatus(ByVal Session As ACCTivate.Session) As String()
        ' A NULL Description or Abbreviation makes that row's Key NULL under default settings.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[Description] + ' (' + [Abbreviation] + ')',[Value]=[GUIDOrderWorkFlowStatus] FROM [dbo].[tbOrderWorkFlowStatus] UNION ALL SELECT  [Key]='<not set>' ,[Value]=NULL ORDER BY [Key]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_PackagingOption() As String()
        Return New String() {"Automatic=A", "Single Carton=1", "No Auto Packaging=N"}
    End Function

    Private Function KVList_ProductControlType() As String()
        Return New String() {"Serial Numbered=#", "Lot Numbered=L", "Number When Invoiced=N", "Standard=S"}
    End Function

    Private Function KVList_ProductCostMethod() As String()
        Return New String() {"Average=A", "Actual=C", "FIFO=F", "LIFO=L", "Standard=S"}
    End Function

    Private Function KVList_ProductType(ByVal Session As ACCTivate.Session) As String()
        ' Only active product types are listed.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[Description],[Value]=[ProductType] FROM [dbo].[tbProductType] WHERE [Active]=1 ORDER BY [Key]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_ShipmentStructure() As String()
        Return New String() {"Pick & Pack (SOPI)=0001", "Standard Pack (SOIP)=0002", "No Pack (SOI)=0004"}
    End Function

    Private Function KVList_TrueFalse() As String()
        Return New String() {"True=True", "False=False"}
    End Function

    Private Function KVList_ProductClass(ByVal Session As ACCTivate.Session) As String()
        ' Keys are "ProductClassID - Description" and values are the class GUID.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[ProductClassID] + ' - ' + [Description],[Value]=[GUIDProductClass] FROM [dbo].[tbProductClass] ORDER BY [ProductClassID]", "Data", False).ToKeyValueArray("="c)
    End Function

    Private Function KVList_Customer(ByVal Session As ACCTivate.Session) As String()
        ' The customer choice list is filled only when there are 100 customers or fewer. At 101 an
        ' empty array is returned and no choices are offered. COUNT skips NULL CustID values, and
        ' if the count cannot be read CInt2 gives 0, so the list is still loaded.
        If Common.CInt2(Session.Connections.ReturnValue("SELECT COUNT([CustID]) FROM [tbCustomer]", Nothing), 0) <= 100 Then
            Return Session.Connections.ReturnDataTable("SELECT [Key]=[CustID] + ' - ' + [CompanyName],[Value]=[GUIDCustomer] FROM [dbo].[tbCustomer] ORDER BY [CustID]", "Data", False).ToKeyValueArray("="c)
        Else
            Return New String() {}
        End If
    End Function

    Private Function KVList_Warehouse(ByVal Session As ACCTivate.Session) As String()
        ' Keys are "WarehouseID - Description" and values are the warehouse GUID.
        Return Session.Connections.ReturnDataTable("SELECT [Key]=[WarehouseID] + ' - ' + [Description],[Value]=[GUIDWarehouse] FROM [dbo].[tbWarehouse] ORDER BY [WarehouseID]", "Data", False).ToKeyValueArray("="c)
    End Function

#End Region

End Class

End Namespace
