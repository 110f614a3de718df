' Pushes purchase invoices (bills) and inventory journal entries from the local SQL Server
' database to Intacct. The private SyncOneBillEntry reads one PO invoice and its detail lines,
' builds a create_bill request with a GL account, item and dimensions for each line, submits it,
' and writes the returned key back to tbPOInvoice.TxnID. SyncJournals first runs
' CreateInventoryJournals to group unjournaled inventory transaction details into journals. It
' then replays journal deletions from the event log and sends each journal still lacking a TxnID
' as a GL transaction, storing the returned key. All SQL runs on the shared m_cn connection and
' Transaction, and dimension rules come from m_DimensionConfig, which GetDimensionConfig loads
' before any view is built over it.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate
Partial Public Class Intacct
    Implements ACCTivateAppInterfaces.IIntacct

    ''' <summary>
    ''' Acts only on insert events for records owned by the local side. Any other operation, or an
    ''' Intacct-owned record, returns without sending anything.
    ''' </summary>
    Private Sub SyncOneBillEntry( _
            Info As SyncFunctionInfo)
        Dim Request As IntacctRequest

        Request = GetIntacctRequest(True)

        If Info.OwnedByACCT AndAlso _
                Info.Operation = EventLogOperation.eloInsert Then
            Dim Response As IntacctXML.Response.result

            Dim BillInfo As New DataTable
            Dim BillDetailInfo As New DataTable
            Dim DetailRow As DataRow
            Dim Bill As IntacctXML.Request.create_bill
            Dim ItemInfo As IntacctXML.Request.lineitem()
            Dim I As Integer
            Dim Cmd As SqlCommand
            Dim DataAdapter As SqlDataAdapter
            Dim Dims As ACCTivateDimensions

            ' The cache lives in an instance field across calls, so a product ID already in it
            ' skips the CheckAndCreateIntacctItem lookup on later lines and later bills.
            If m_IntacctItemCache Is Nothing Then
                m_IntacctItemCache = New HashSet(Of String)
            End If

            ' Must run before the DataView below, which wraps m_DimensionConfig.
            GetDimensionConfig()

            ' Keeps only the dimension rules for POInvoiceLine, sorted by DimensionType. The same
            ' view is passed to SetDimensions for every line of the bill.
            Dim POInvoiceDims As New DataView( _
                m_DimensionConfig, _
                "TransactionType='POInvoiceLine'", "DimensionType", DataViewRowState.CurrentRows)
            ' Maps dimension type names to Intacct line-item field names. The comparer is
            ' case-insensitive, so "class" and "Class" find the same entry.
            Dim BillDimEntryNames As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

            With BillDimEntryNames
                .Add("Class", "classid")
                .Add("Department", "departmentid")
                .Add("Employee", "employeeid")
                .Add("Item", "itemid")
                .Add("Location", "locationid")
                .Add("Project", "projectid")
            End With

            ' Header query. Because of the InvoiceDate filter, an undated invoice returns no row
            ' and is reported as not found. The LEFT JOINs keep invoices with no PO or no vendor
            ' type, leaving PONumber or VendorType null.
            Cmd = New SqlCommand( _
                "SELECT " & _
                "    pi.InvoiceDate," & _
                "    pi.DueDate," & _
                "    pi.InvoiceNumber," & _
                "    p.PONumber," & _
                "    v.VendorID," & _
                "    vt.Name AS VendorType " & _
                "FROM " & _
                "    tbPOInvoice AS pi" & _
                "    INNER JOIN tbVendor AS v" & _
                "    ON v.GUIDVendor=pi.GUIDVendor" & _
                "    LEFT JOIN tbPO AS p" & _
                "    ON p.GUIDPO=pi.GUIDPO" & _
                "    LEFT JOIN tbVendorType AS vt " & _
                "    ON vt.GUIDVendorType=v.GUIDVendorType " & _
                "WHERE GUIDPOInvoice=@GUIDPOInvoice " & _
                "AND InvoiceDate IS NOT NULL" _
                , m_cn, Transaction)

            Cmd.Parameters.Add("@GUIDPOInvoice", SqlDbType.UniqueIdentifier).Value = Info.ACCTKey
            DataAdapter = New SqlDataAdapter(Cmd)
            DataAdapter.Fill(BillInfo)

            ' Detail query. Lines with LineType '*' are excluded, and the INNER JOIN drops any
            ' line without a matching GL expense account.
            Cmd = New SqlCommand( _
                "SELECT " & _
                "    id.LineType," & _
                "    id.Description," & _
                "    LineAmount," & _
                "    id.GUIDProduct," & _
                "    id.ProductID," & _
                "    g.Account AS GLAccountNo," & _
                "    pc.ProductClassID, " & _
                "    p.ProductType " & _
                "FROM " & _
                "    tbPOInvoiceDetail AS id" & _
                "    INNER JOIN tbGLAccount AS g" & _
                "    ON g.GUIDAccount=id.GUIDGLExpenseAccount" & _
                "    LEFT JOIN tbProduct AS p" & _
                "    ON p.GUIDProduct=id.GUIDProduct" & _
                "    LEFT JOIN tbProductClass AS pc" & _
                "    ON pc.GUIDProductClass=p.GUIDProductClass" & _
                "   WHERE GUIDPOInvoice=@GUIDPOInvoice" & _
                "   AND LineType<>'*'" _
                , m_cn, Transaction)

            Cmd.Parameters.Add("@GUIDPOInvoice", SqlDbType.UniqueIdentifier).Value = Info.ACCTKey
            DataAdapter = New SqlDataAdapter(Cmd)
            DataAdapter.Fill(BillDetailInfo)

            ' Both early exits only write debug output. Neither calls MarkAsSynced or sets TxnID.
            If BillInfo.Rows.Count = 0 Then
                Debug.WriteLine(String.Format("Could not find Acctivate bill {0}", Info.ACCTKey.Value.ToString))
            ElseIf BillDetailInfo.Rows.Count = 0 Then
                Debug.WriteLine(String.Format("Acctivate bill {0} has no details", Info.ACCTKey.Value.ToString))
            Else
                ' Despite its name, DetailRow holds the invoice header row and is read again
                ' inside the line loop for VendorType.
                DetailRow = BillInfo.Rows(0)

                Bill = New IntacctXML.Request.create_bill

                With Bill
                    .vendorid = DetailRow.Field(Of String)("VendorID")
                    ' InvoiceDate cannot be null here because the header query filtered such rows
                    ' out.
                    MakeIntacctDate(.datecreated, DetailRow.Field(Of Date)("InvoiceDate"))

                    Dim StartDate As IntacctXML.Request.DATE = Nothing

                    ' With no due date, the bill's start date falls back to the invoice date. It
                    ' goes into the single-element Items choice array.
                    If IsDBNull(DetailRow("DueDate")) Then
                        StartDate = .datecreated
                    Else
                        MakeIntacctDate(StartDate, DetailRow.Field(Of Date)("DueDate"))
                    End If

                    ReDim .Items(0)
                    .Items(0) = StartDate
                    .billno = DetailRow.Field(Of String)("InvoiceNumber")
                    .ponumber = DetailRow.Field(Of String)("PONumber")

                    ' One Intacct line item per detail row. ReDim takes the upper bound, so 3 rows
                    ' give indices 0 to 2.
                    ReDim ItemInfo(BillDetailInfo.Rows.Count - 1)

                    For I = 0 To BillDetailInfo.Rows.Count - 1
                        Dim DetailItemRow As DataRow
                        Dim Item As String

                        DetailItemRow = BillDetailInfo.Rows(I)

                        ' Dims is a value type reused on every pass. All four fields are
                        ' overwritten, so no value carries over from the previous line.
                        With Dims
                            .ProductClass = DetailItemRow.Field(Of String)("ProductClassID")
                            .ProductType = DetailItemRow.Field(Of String)("ProductType")
                            .VendorType = DetailRow.Field(Of String)("VendorType")
                            .User = m_Session.User.LogonID
                        End With

                        ItemInfo(I) = New IntacctXML.Request.lineitem

                        With ItemInfo(I)

                            ' Selects glaccountno as the XML element that .Item is written as.
                            .ItemElementName = IntacctXML.Request.ItemChoiceType.glaccountno
                            .Item = DetailItemRow.Field(Of String)("GLAccountNo")
                            ' Formatted with two decimals, so 12.5 becomes "12.50".
                            .amount = DetailItemRow.Field(Of Decimal)("LineAmount").ToString("0.00")

                            Item = DetailItemRow.Field(Of String)("ProductID")

                            ' Comment lines ("C") use their description as the memo. All other
                            ' lines use the product ID.
                            If DetailItemRow.Field(Of String)("LineType") = "C" Then
                                .memo = DetailItemRow.Field(Of String)("Description")
                            Else
                                .memo = Item

                            End If

                            ' Only lines linked to a product get an itemid. The product is created
                            ' in Intacct first when its ID is non-empty and not yet cached.
                            If Not IsDBNull(DetailItemRow("GUIDProduct")) Then
                                If Item <> "" AndAlso Not m_IntacctItemCache.Contains(Item) Then
                                    CheckAndCreateIntacctItem(
                                        DetailItemRow.Field(Of Guid)("GUIDProduct"), Item)
                                End If

                                .itemid = Item
                            End If
                        End With

                        ' Adds per-line dimensions from the POInvoiceLine rules, using Dims for
                        ' the values and the name map for the target fields.
                        SetDimensions(ItemInfo(I), POInvoiceDims, Dims, BillDimEntryNames)
                    Next

                    .billitems = ItemInfo

                End With

                ' Each bill goes out in its own request.
                Request.AppendBillAddQuery(Bill)
                Response = Request.Submit(False)

                ' On failure only a warning is logged, built from the first error message. The
                ' event is not marked synced and TxnID stays unset.
                If Response.status <> "success" Then
                    LogSyncWarning(String.Format("Error creating bill {0}: {1}", Bill.billno, IntacctException.GetIntacctErrorText(Response.errormessage(0))))
                Else
                    ' MarkAsSynced runs before TxnID is written, and both happen inside the shared
                    ' Transaction.
                    MarkAsSynced(Info.RecordNo, Info.LogSourceIsACCT)

                    Cmd = New SqlCommand( _
                        "UPDATE tbPOInvoice " & _
                        "SET TxnID=@TxnID " & _
                        "WHERE GUIDPOInvoice=@GUIDPOInvoice", m_cn, Transaction)

                    Cmd.Parameters.Add("@GUIDPOInvoice", SqlDbType.UniqueIdentifier).Value = Info.ACCTKey
                    ' The bill key is stored as an integer, unlike journal keys, which are stored
                    ' as varchar.
                    Cmd.Parameters.Add("@TxnID", SqlDbType.Int).Value = Response.Item
                    Cmd.ExecuteNonQuery()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Public entry point. It converts string arguments into a SyncFunctionInfo and delegates to
    ''' the private overload.
    ''' </summary>
    Public Sub SyncOneBillEntry( _
            Operation As String, _
            ACCTKey As String, _
            IntacctKey As String, _
            FromACCT As Boolean) _
            Implements ACCTivateAppInterfaces.IIntacct.SyncOneBillEntry

        m_LastException = Nothing

        Try
            Dim Info As SyncFunctionInfo

            ' The call does not come from an event-log row, so RecordNo is -1. That is the value
            ' MarkAsSynced receives on success.
            Info.RecordNo = -1
            ' The operation code is the character code of the first character of Operation. It is
            ' compared against EventLogOperation members, and an empty string makes Asc throw.
            Info.Operation = Asc(Operation)

            ' An empty key becomes Nothing. Any other text must parse as a GUID, or the
            ' constructor throws and the exception is recorded and rethrown.
            Info.ACCTKey = If(ACCTKey = "", Nothing, New Guid(ACCTKey))
            Info.IntacctKey = IntacctKey
            Info.OwnedByACCT = FromACCT
            Info.Timestamp = Date.MinValue
            Info.LogSourceIsACCT = True

            SyncOneBillEntry(Info)

        Catch ex As Exception
            ' Recording the exception lets callers read it later. The bare Throw keeps the
            ' original stack trace.
            m_LastException = ex
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every step completes. Any exception is recorded and rethrown instead
    ''' of returning False.
    ''' </summary>
    Public Function SyncJournals() As Boolean Implements ACCTivateAppInterfaces.IIntacct.SyncJournals
        m_LastException = Nothing

        Try
            Using Progress As New IntacctSyncProgressUpdater( _
                m_Session.User, "Journal")
                ' -1 is passed as the total count. CutoffDate is read from the progress updater
                ' and limits both the deletions and the journals sent.
                Progress.Start(-1)

                Dim CutoffDate As Date = Progress.CutoffDate
                Dim TransactionInfo As New DataTable
                Dim JournalID As String

                ' Falls back to journal ID "IJ" when the company option is empty.
                JournalID = m_Session.Company.GetOptionStr("Intacct", "GLJournalID")

                If JournalID = "" Then
                    JournalID = "IJ"
                End If

                ' Create ACCTivate journal objects
                CreateInventoryJournals()

                ' Loads the dimension rules used by the per-line DataViews later in this method.
                GetDimensionConfig()

                ' Delete journals in Intacct that have been deleted in ACCTivate
                Dim DeleteInfo As DataTable

                ' Delete events for journals since the cutoff date.
                DeleteInfo = GetACCTEventLog(CutoffDate, SyncObjectTypes.sotJournal, EventLogOperationFlags.elofDelete)

                For I As Integer = 0 To DeleteInfo.Rows.Count - 1
                    Dim DeleteRow As DataRow
                    Dim Request As IntacctRequest
                    Dim DeletedOK As Boolean

                    DeleteRow = DeleteInfo.Rows(I)
                    DeletedOK = True

                    ' An event with no IntacctKey has nothing to delete remotely. DeletedOK stays
                    ' True, so it is simply marked synced.
                    If Not IsDBNull(DeleteRow("IntacctKey")) Then
                        Dim Response As IntacctXML.Response.result

                        Request = GetIntacctRequest(True)
                        Request.AppendJournalDeleteQuery(DeleteRow("IntacctKey"))
                        Response = Request.Submit(False)

                        If Response.status <> "success" Then
                            Dim ErrorMessage As IntacctXML.Response.errormessage = Response.errormessage(0)
                            Dim Errors As List(Of IntacctXML.Response.error) = ErrorMessage.error.Cast(Of IntacctXML.Response.error).ToList

                            For Each Err As IntacctXML.Response.error In Errors
                                ' This error number is treated as success, so a journal already
                                ' gone in Intacct still gets its event marked synced. Any other
                                ' error number logs a warning, leaves the event unsynced, and
                                ' stops the scan.
                                If Err.errorno = "DL03000005" Then
                                    ' No data found (already deleted in Intacct)
                                Else
                                    LogSyncWarning(String.Format("Error deleting journal {0}: {1}", Request.RequestTag(0), IntacctException.GetIntacctErrorText(ErrorMessage)))
                                    DeletedOK = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If DeletedOK Then
                        MarkAsSynced(DeleteRow("RecordNo"), True)
                    End If
                Next

                ' Selects journals never sent (TxnID null) and not flagged DoNotSync.
                Dim Cmd As New SqlCommand( _
                    "SELECT " & _
                    "    GUIDJournal," & _
                    "    TxnID," & _
                    "    TxnDate," & _
                    "    RefNumber," & _
                    "    TimeCreated," & _
                    "    TimeModified," & _
                    "    DoNotSync AS [_DoNotSync] " & _
                    "FROM " & _
                    "    tbJournal " & _
                    "WHERE " & _
                    "    TxnID IS NULL" & _
                    "    AND DoNotSync=0", m_cn, Transaction)

                ' Without a valid SQL date cutoff, every unsent journal is selected regardless of
                ' when it was modified.
                If ValidSqlDate(CutoffDate) Then
                    Cmd.CommandText &= " AND TimeModified>=@TimeModified"
                    Cmd.Parameters.Add("@TimeModified", SqlDbType.DateTime).Value = CutoffDate
                End If

                Dim hdrCmd As SqlCommand
                Dim updCmd As SqlCommand
                Dim DataAdapter As SqlDataAdapter
                Dim CmdBuilder As SqlCommandBuilder

                ' Despite its name, this reads a journal's lines from JournalLine. Its parameter
                ' is reset for each journal in the loop below.
                hdrCmd = New SqlCommand( _
                    "SELECT " & _
                    "    g.Account," & _
                    "    j.Amount," & _
                    "    j.TransactionType," & _
                    "    j.Memo," & _
                    "    c.CustID " & _
                    "FROM " & _
                    "    JournalLine AS j" & _
                    "    LEFT JOIN tbGLAccount AS g ON j.GUIDAccount=g.GUIDAccount" & _
                    "    LEFT JOIN tbCustomer AS c ON j.GUIDEntity=c.GUIDCustomer" & _
                    " WHERE j.GUIDJournal=@GUIDJournal" _
                    , m_cn, Transaction)

                hdrCmd.Parameters.Add("@GUIDJournal", SqlDbType.UniqueIdentifier)

                ' Writes the Intacct journal key back as a varchar(20) after a successful create.
                updCmd = New SqlCommand( _
                    "UPDATE tbJournal " & _
                    "SET TxnID=@Key " & _
                    "WHERE GUIDJournal=@GUIDJournal" _
                    , m_cn, Transaction)

                With updCmd.Parameters
                    .Add("@Key", SqlDbType.VarChar, 20)
                    .Add("@GUIDJournal", SqlDbType.UniqueIdentifier)
                End With

                DataAdapter = New SqlDataAdapter(Cmd)
                CmdBuilder = New SqlCommandBuilder(DataAdapter)
                ' FillSchema loads the table's key and column metadata before the rows are filled.
                DataAdapter.FillSchema(TransactionInfo, SchemaType.Source)
                DataAdapter.Fill(TransactionInfo)

                For I As Integer = 0 To TransactionInfo.Rows.Count - 1
                    Dim Request As IntacctRequest
                    Dim TxnRow As DataRow

                    Request = GetIntacctRequest(True)
                    TxnRow = TransactionInfo.Rows(I)

                    hdrCmd.Parameters("@GUIDJournal").Value = TxnRow("GUIDJournal")
                    ' The DataAdapter variable is repointed at the line query on each pass.
                    DataAdapter = New SqlDataAdapter(hdrCmd)

                    Dim TransactionTypeInfo As New DataTable
                    Dim TransactionTypeName As String = ""
                    Dim BillDimEntryNames As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
                    Dim Dims As ACCTivateDimensions

                    With BillDimEntryNames
                        .Add("Class", "classid")
                        .Add("Department", "departmentid")
                        .Add("Employee", "employeeid")
                        .Add("Item", "itemid")
                        .Add("Location", "locationid")
                        .Add("Project", "projectid")
                    End With

                    ' Dims is reset for each journal and only User is set, so product-class,
                    ' product-type and vendor-type values are empty when dimensions are applied to
                    ' journal lines.
                    Dims = Nothing
                    Dims.User = m_Session.User.LogonID

                    DataAdapter.Fill(TransactionTypeInfo)

                    ' A journal with no lines is skipped silently. Its TxnID stays null, so it is
                    ' selected again on the next run.
                    If TransactionTypeInfo.Rows.Count > 0 Then
                        Dim JournalInfo As New IntacctXML.Request.create_gltransaction
                        Dim IsOK As Boolean = True

                        With JournalInfo
                            .journalid = JournalID
                            MakeIntacctDate(.datecreated, TxnRow.Field(Of Date)("TxnDate"))
                            .description = "Acctivate inventory cost journal entry"
                            .referenceno = TxnRow.Field(Of String)("RefNumber")
                            .gltransactionentries = New IntacctXML.Request.gltransactionentries

                            With .gltransactionentries
                                ReDim .glentry(TransactionTypeInfo.Rows.Count - 1)


                                For J As Integer = 0 To TransactionTypeInfo.Rows.Count - 1
                                    Dim LineRow As DataRow

                                    LineRow = TransactionTypeInfo.Rows(J)

                                    ' Rounds to two places with SymArithRound, and a null amount
                                    ' becomes 0. A line of -40 becomes a credit of "40.00", and 0
                                    ' becomes a debit of "0.00".
                                    Dim Amount As Decimal = DefaultIfNull(Of Decimal)( _
                                        SymArithRound(LineRow.Field(Of Decimal?)("Amount"), 2), 0)
                                    Dim POInvoiceDims As DataView

                                    .glentry(J) = New IntacctXML.Request.glentry

                                    With .glentry(J)
                                        .trtype = If(Amount < 0, "credit", "debit")
                                        .glaccountno = LineRow.Field(Of String)("Account")

                                        ' A missing account, from an unmatched LEFT JOIN, blocks
                                        ' the whole journal rather than just this line.
                                        If .glaccountno = "" Then
                                            IsOK = False
                                        End If

                                        .amount = Math.Abs(Amount).ToString("0.00")
                                        .memo = LineRow.Field(Of String)("Memo")

                                        Dim TransactionType As String = LineRow.Field(Of String)("TransactionType")

                                        ' The code picks which dimension rules apply to the line.
                                        ' A code not listed here keeps the name from the previous
                                        ' line, or "" on the journal's first line.
                                        Select Case TransactionType
                                            Case "S"
                                                .customerid = LineRow.Field(Of String)("CustID")
                                                TransactionTypeName = "SalesInvoiceLine"
                                            Case "A"
                                                TransactionTypeName = "InventoryAdj"
                                            Case "V"
                                                TransactionTypeName = "InventoryBalAdj"
                                            Case "N"
                                                TransactionTypeName = "InventoryCount"
                                            Case "I"
                                                TransactionTypeName = "InventoryIssue"
                                            Case "R"
                                                TransactionTypeName = "InventoryReceipt"
                                            Case "L"
                                                TransactionTypeName = "LandedCost"

                                        End Select
                                    End With

                                    ' Builds a view of the rules for this line's transaction type,
                                    ' sorted by DimensionType.
                                    POInvoiceDims = New DataView( _
                                        m_DimensionConfig, _
                                        String.Format("TransactionType='{0}'", TransactionTypeName), _
                                        "DimensionType", _
                                        DataViewRowState.CurrentRows)

                                    SetDimensions(JournalInfo.gltransactionentries.glentry(J), POInvoiceDims, Dims, BillDimEntryNames)
                                Next
                            End With
                        End With

                        ' The journal is sent only if every line had a GL account. Otherwise the
                        ' warning below is logged and TxnID stays null.
                        If IsOK Then
                            Dim Response As IntacctXML.Response.result

                            Request.AppendJournalAddQuery(JournalInfo)
                            Response = Request.Submit(False)

                            If Response.status <> "success" Then
                                LogSyncWarning(String.Format("Error creating journal {0}: {1}", JournalInfo.referenceno, IntacctException.GetIntacctErrorText(Response.errormessage(0))))
                            Else
                                ' The key is written back only when the response item is a string.
                                ' Otherwise the journal keeps a null TxnID and is sent again next
                                ' run.
                                If TypeOf (Response.Item) Is String Then
                                    updCmd.Parameters("@Key").Value = Response.Item
                                    updCmd.Parameters("@GUIDJournal").Value = TxnRow("GUIDJournal")
                                    updCmd.ExecuteNonQuery()
                                End If
                            End If
                        Else
                            LogSyncWarning(String.Format("Not creating journal entry for {0} because a GL account number is missing", TxnRow("GUIDJournal")))
                        End If
                    End If
                Next
            End Using

            ' Reached only if the whole loop completes. An exception skips the sync-time update,
            ' so the next run uses the same cutoff.
            UpdateSyncTime("Journal")
            Return True

        Catch ex As Exception
            m_LastException = ex
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Groups inventory transaction details that have no TxnID into journals keyed by date and
    ''' session type. It also refreshes each row's debit and credit accounts to the current ones,
    ''' then saves both changes through the adapter's UpdateCommand.
    ''' </summary>
    Private Sub CreateInventoryJournals()
        Dim LastSessionType As String = ""
        Dim LastDate As Date

        Dim JournalGuid As Guid
        Dim TransactionInfo As New DataTable
        ' The ordering puts rows with the same date and session type next to each other, so each
        ' run of them shares one journal. For example, rows (D1,A),(D1,A),(D1,B) get two journals.
        Dim Cmd As New SqlCommand( _
            "SELECT " & _
            "    GUIDINVTransactionDetail, " & _
            "    GUIDJournal, " & _
            "    TransactionDate, " & _
            "    GUIDDebitAccount, " & _
            "    GUIDCreditAccount, " & _
            "    SessionType, " & _
            "    GUIDClass, " & _
            "    GUIDCurrentDebitAccount, " & _
            "    GUIDCurrentCreditAccount " & _
            "FROM InventoryJournalDetail " & _
            "WHERE TxnID IS NULL " & _
            "ORDER BY " & _
            "    TransactionDate, " & _
            "    SessionType, " & _
            "    GUIDClass" _
            , m_cn, Transaction)
        Dim DataAdapter As New SqlDataAdapter(Cmd)

        With DataAdapter
            ' Updates the base table tbINVTransactionDetail, not the InventoryJournalDetail
            ' source. Parameters bind by SourceColumn, so each modified row supplies its own
            ' values.
            .UpdateCommand = New SqlCommand( _
                "UPDATE tbINVTransactionDetail " & _
                "SET " & _
                "    GUIDJournal=@GUIDJournal, " & _
                "    GUIDDebitAccount=@GUIDDebitAccount," & _
                "    GUIDCreditAccount=@GUIDCreditAccount " & _
                "WHERE GUIDINVTransactionDetail=@GUIDITD")

            With .UpdateCommand.Parameters
                .Add("@GUIDJournal", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDJournal"
                .Add("@GUIDDebitAccount", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDDebitAccount"
                .Add("@GUIDCreditAccount", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDCreditAccount"
                .Add("@GUIDITD", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDINVTransactionDetail"
            End With
        End With

        DataAdapter.Fill(TransactionInfo)

        For I As Integer = 0 To TransactionInfo.Rows.Count - 1
            Dim TxnRow As DataRow

            TxnRow = TransactionInfo.Rows(I)

            ' Rows with a null date are logged and left unedited, so Update sends nothing for
            ' them.
            If IsDBNull(TxnRow("TransactionDate")) Then
                LogSyncWarning("CreateInventoryJournals ignoring balance adjustment transaction with NULL transaction date")
            Else
                ' Rows that already have a journal keep it and do not change LastSessionType or
                ' LastDate.
                If IsDBNull(TxnRow("GUIDJournal")) Then
                    ' A new journal is created when the session type or date differs from the last
                    ' journal created. LastDate starts at the Date default, so the first dated row
                    ' normally opens a journal.
                    If LastSessionType <> DefaultIfNull(Of String)(TxnRow("SessionType"), "") OrElse _
                            LastDate <> TxnRow.Field(Of Date)("TransactionDate") Then
                        If IsDBNull(TxnRow("GUIDJournal")) Then
                            JournalGuid = CreateJournal( _
                                TxnRow.Field(Of Date)("TransactionDate"), _
                                DefaultIfNull(Of String)(TxnRow("SessionType"), ""))

                            LastSessionType = DefaultIfNull(Of String)(TxnRow("SessionType"), "")
                            LastDate = TxnRow.Field(Of Date)("TransactionDate")
                        End If
                    End If

                    ' Uses the JournalGuid from the most recent CreateJournal call, which is
                    ' shared by the following rows with the same key.
                    If IsDBNull(TxnRow("GUIDJournal")) Then
                        TxnRow("GUIDJournal") = JournalGuid
                    End If
                End If

                ' The debit account is set to the current debit account when it is null or
                ' differs. Rows that already match keep their value.
                If Not IsDBNull(TxnRow("GUIDDebitAccount")) Then
                    With TxnRow
                        If .Field(Of Guid?)("GUIDDebitAccount") <> .Field(Of Guid?)("GUIDCurrentDebitAccount") Then
                            TxnRow("GUIDDebitAccount") = TxnRow("GUIDCurrentDebitAccount")
                        End If
                    End With
                Else
                    TxnRow("GUIDDebitAccount") = TxnRow("GUIDCurrentDebitAccount")
                End If

                ' The same rule as for the debit account, applied to the credit account.
                If Not IsDBNull(TxnRow("GUIDCreditAccount")) Then
                    With TxnRow
                        If .Field(Of Guid?)("GUIDCreditAccount") <> .Field(Of Guid?)("GUIDCurrentCreditAccount") Then
                            TxnRow("GUIDCreditAccount") = TxnRow("GUIDCurrentCreditAccount")
                        End If
                    End With
                Else
                    TxnRow("GUIDCreditAccount") = TxnRow("GUIDCurrentCreditAccount")
                End If

                ' Ends the row's edit. Rows whose values changed are then marked Modified and are
                ' written by Update.
                TxnRow.EndEdit()
            End If
        Next

        ' The UpdateCommand was built without a connection, so it gets the shared connection and
        ' Transaction just before Update runs.
        With DataAdapter.UpdateCommand
            .Connection = m_cn
            .Transaction = Transaction
        End With

        ' Sends one UPDATE per modified row. Rows left unchanged are not sent.
        DataAdapter.Update(TransactionInfo)
    End Sub

End Class
End Namespace
