' Builds the vendor timeline definitions and loads the detail of one activity for the data
' presentation layer. GetVendorTimelineInfo checks the permissions of m_User to decide which
' record categories to include. Each category becomes a UnionTypeDefinition made of a map from
' output column to SQL expression, the columns shown in the timeline, and a FROM/WHERE fragment
' filtered by the @IDVendor parameter. GetVendorTimelineTypes passes the _VendorTimelineInfo field
' to GetTimelineTypes. GetActivityDetailAsync opens one connection and runs four queries one after
' another, loading each into a named table of a DataSet, and then adds a custom-fields table read
' over the same connection.
Imports System.Runtime.CompilerServices
Imports ACCTivateApp.ACCTivate.Common
Imports ACCTivateApp.ACCTivate.Extensions
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.Common


Namespace ACCTivateApp.ACCTivate.DataPresentation
Partial Public Class Queries

    ''' <summary>
    ''' Gets definitions for vendor related data
    ''' that can be presented in timeline view.
    '''
    ''' </summary>
    ''' <returns>
    ''' A list of <see cref="UnionTypeDefinition"/>
    ''' objects to be used by <see cref="PresentTimelineData"/>.
    ''' </returns>
    ''' <remarks>
    ''' Note tbNotes.NoteType and RecordType are not necessarily connected.
    ''' Selected Types do not include idname, but do include abbreviations which appear in the Timeline.
    ''' </remarks>
    Private Function GetVendorTimelineInfo() As List(Of UnionTypeDefinition)
        ' Entries are added in a fixed order: purchase orders, notes, invoices, receipts and
        ' landed cost, followed by whatever AddActivityTimelineInfo appends.
        Dim list As New List(Of UnionTypeDefinition)

        ' These three variables are reused by each category, and each block assigns new instances
        ' before calling Add, so no two definitions share a dictionary or list.
        Dim AllColumns As Dictionary(Of String, String)
        Dim TimelineDisplayColumns As List(Of String)
        Dim BaseSQL As String

        ' Purchase orders are included for any permission level except NoPermission.
        If m_User.GetAccessPermission("Purchasing", "PurchaseOrder") <> AccessPermissionType.NoPermission Then
            '// Purchase Orders
            AllColumns = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With AllColumns
                ' A quoted literal gives every row of this category the code 'O', the same code
                ' passed to the UnionTypeDefinition below. Every category in this method supplies
                ' RecordType and SortTimestamp.
                .Add("RecordType", "'O'")
                .Add("GUID", "GUIDPO")
                .Add("SortTimestamp", "DateEntered")
                ' Entries set to Nothing carry no expression of their own; only the key is
                ' supplied.
                .Add("PONumber", Nothing)
                .Add("POStatus", Nothing)
                ' Each single-letter status maps to a label, so 'I' becomes 'Issued'. Any other
                ' code, including NULL, gives an empty string.
                .Add("POStatusDescription", "CASE POStatus WHEN 'E' THEN 'Entered' WHEN 'Q' THEN 'Quote' WHEN 'A' THEN 'Pending Approval' WHEN 'I' THEN 'Issued' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END")
                ' Prefixed expressions depend on the aliases p, o and w declared in BaseSQL, so
                ' renaming an alias there means updating these entries as well.
                .Add("EnteredBy", "p.EnteredBy")
                .Add("StatusDate", "p.StatusDate")
                .Add("DateIssued", Nothing)
                .Add("DateRequested", Nothing)
                .Add("PromisedDate", Nothing)
                .Add("DontShipBefore", "p.DontShipBefore")
                .Add("DontShipAfter", "p.DontShipAfter")
                .Add("TotalAmount", "p.TotalAmount")
                .Add("Warehouse", "w.WarehouseID")
                .Add("GUIDOrder", "o.GUIDOrder")
                .Add("OrderNumber", "o.OrderNumber")
            End With
            ' Display entries are source-column references, some qualified with an alias such as
            ' o.OrderNumber, so they must stay valid against the tables joined in BaseSQL.
            TimelineDisplayColumns = New List(Of String)
            With TimelineDisplayColumns
                .Add("PONumber")
                .Add("o.OrderNumber")
            End With
            ' The vendor id is bound through the @IDVendor parameter and is never concatenated
            ' into the text. The LEFT JOINs keep purchase orders that have no linked order or
            ' warehouse; those rows get NULL OrderNumber and Warehouse.
            BaseSQL = $"tbPO AS p LEFT JOIN tbOrders AS o ON o.GUIDOrder=p.GUIDOrder LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=p.GUIDWarehouse WHERE p.{ "GUIDVendor"}=@IDVendor"
            list.Add(New UnionTypeDefinition("O", "Purchase Orders", BaseSQL, AllColumns, TimelineDisplayColumns))
        End If

        '// Notes and Emails
        AllColumns = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
        ' Notes and emails have no permission check, so this category is always present.
        With AllColumns
            ' RecordType comes from the DocType column, so rows carry 'E' or 'N' as filtered in
            ' BaseSQL, even though the definition itself is registered under "N".
            .Add("RecordType", "DocType")
            .Add("GUID", "GUIDNotes")
            .Add("SortTimestamp", "DateAdded")
            .Add("Note", Nothing)
            .Add("AddedBy", Nothing)
            .Add("ReminderDate", Nothing)
            .Add("AssignedTo", Nothing)
            ' ReminderOverdue is 1 only when the reminder date has passed and the note is not
            ' completed. A NULL ReminderDate makes the comparison unknown, which gives 0.
            .Add("ReminderOverdue", "CAST(CASE WHEN ReminderDate < GETDATE() AND Completed=0 THEN 1 ELSE 0 END AS bit)")
            .Add("NoteCompleted", "Completed")
            .Add("Priority", Nothing)
            .Add("EmailSubject", Nothing)
            .Add("EmailTo", Nothing)
            .Add("EmailFrom", Nothing)
            ' SELECT 1 WHERE EXISTS returns either 1 or no row. No row becomes NULL, and COALESCE
            ' turns that into 0. A document must match both the note GUID and its DocType to
            ' count.
            .Add("HasAttachment", "CAST(COALESCE((SELECT 1 WHERE EXISTS(SELECT * FROM tbDocument WHERE GUIDLink=n.GUIDNotes And LinkType=n.DocType)),0) AS bit)")
        End With
        TimelineDisplayColumns = New List(Of String)
        With TimelineDisplayColumns
            .Add("Note")
            .Add("EmailSubject")
            .Add("EmailTo")
            .Add("EmailFrom")
        End With
        ' Notes reach the vendor only through the inner join to tbPO, so a note whose GUIDLink is
        ' not one of this vendor's purchase orders, or whose NoteType is not 'P', is excluded.
        BaseSQL = $"tbNotes AS n INNER JOIN tbPO AS p ON p.GUIDPO=n.GUIDLink WHERE p.{"GUIDVendor"}=@IDVendor AND DocType IN ('E','N') AND NoteType='{"P"}'"
        list.Add(New UnionTypeDefinition("N", "Notes and Email", BaseSQL, AllColumns, TimelineDisplayColumns))

        ' Purchase invoices need any permission other than NoPermission on PurchaseInvoice.
        If m_User.GetAccessPermission("Purchasing", "PurchaseInvoice") <> AccessPermissionType.NoPermission Then
            '// Purchase Invoices
            AllColumns = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With AllColumns
                .Add("RecordType", "'I'")
                .Add("GUID", "GUIDPOInvoice")
                .Add("SortTimestamp", "InvoiceDate")
                .Add("InvoiceNumber", Nothing)
                .Add("TransactionDate", Nothing)
                .Add("Terms", "t.Description")
                .Add("TaxCode", "c.Name")
                .Add("TaxCodeDescription", "c.Description")
                .Add("Balance", Nothing)
                .Add("Amount", Nothing)
                .Add("DiscountAmount", Nothing)
                .Add("GUIDPO", "i.GUIDPO")
                .Add("PONumber", "p.PONumber")
            End With
            BaseSQL = "tbPOInvoice AS i LEFT JOIN tbPO AS p ON p.GUIDPO=i.GUIDPO LEFT JOIN tbTermsCode AS t ON t.GUIDTerms=i.GUIDTerms LEFT JOIN tbTaxCode AS c ON c.GUIDTaxCode=i.GUIDTaxCode WHERE i.GUIDVendor=@IDVendor"
            ' Without VendorBalance permission, only invoices with FromQB=0 remain. The fragment
            ' is appended after the existing WHERE, so it has to start with AND.
            If m_User.GetAccessPermission("Purchasing", "VendorBalance") = AccessPermissionType.NoPermission Then
                BaseSQL &= " AND i.FromQB=0"
            End If
            TimelineDisplayColumns = New List(Of String)
            With TimelineDisplayColumns
                .Add("InvoiceNumber")
                .Add("p.PONumber")
            End With
            list.Add(New UnionTypeDefinition("I", "Purchase Invoices", BaseSQL, AllColumns, TimelineDisplayColumns))
        End If


        ' Receipts and landed cost share this one permission check, so both are added or neither
        ' is.
        If m_User.GetAccessPermission("Inventory", "InventoryTransactions") <> AccessPermissionType.NoPermission Then
            '// Receipts
            AllColumns = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With AllColumns
                .Add("RecordType", "'R'")
                .Add("SortTimestamp", "RegDate")
                ' These inventory categories have no GUID key; GUIDINVTransaction is supplied
                ' instead.
                .Add("GUIDINVTransaction", Nothing)
                ' RegTrans shows the register number alone when the register holds only
                ' transaction 1. Otherwise it appends the transaction number: register 120 with
                ' transactions 1 and 2 gives "120-1" and "120-2", while a register with only
                ' transaction 1 gives "120".
                .Add("RegTrans", "CAST(r.RegNumber AS varchar(10))+CASE WHEN EXISTS(SELECT * FROM tbINVTransaction WHERE RegNumber=r.RegNumber AND TransactionNumber<>1) THEN '-'+CAST(TransactionNumber AS varchar(10)) ELSE '' END")
                .Add("PONumber", "t.PONumber")
                .Add("GUIDPO", "p.GUIDPO")
                .Add("OpenedBy", Nothing)
                .Add("Warehouse", "w.WarehouseID")
                .Add("Reference", "p.Reference")
                ' Amount sums the detail lines of the same register and transaction. When there
                ' are no detail rows, SUM returns NULL rather than 0.
                .Add("Amount", "(SELECT SUM(Amount) FROM tbINVTransactionDetail AS d WHERE d.RegNumber=t.RegNumber AND d.TransactionNumber=t.TransactionNumber)")
            End With
            TimelineDisplayColumns = New List(Of String)
            With TimelineDisplayColumns
                .Add("r.RegNumber")
                .Add("TransactionNumber")
                .Add("w.WarehouseID")
                .Add("p.Reference")
                .Add("t.PONumber")
            End With
            ' The vendor filter sits in the INNER JOIN condition, so registers with no transaction
            ' for this vendor drop out. Only posted, unvoided registers with Source 'R' remain.
            ' tbPO is matched on PONumber, not on a GUID.
            BaseSQL = $"tbINVRegister AS r INNER JOIN tbINVTransaction AS t ON t.RegNumber=r.RegNumber AND t.{"GUIDVendor"}=@IDVendor LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=t.GUIDWarehouse LEFT JOIN tbPO AS p ON p.PONumber=t.PONumber WHERE r.PostedToINV=1 AND r.VoidedBy IS NULL AND r.Source='R'"
            list.Add(New UnionTypeDefinition("R", "Receipts", BaseSQL, AllColumns, TimelineDisplayColumns))

            '// Landed Cost
            AllColumns = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With AllColumns
                .Add("RecordType", "'L'")
                .Add("SortTimestamp", "RegDate")
                .Add("GUIDINVTransaction", Nothing)
                ' Same RegTrans rule as for receipts: a suffix appears only when the register has
                ' a transaction numbered other than 1.
                .Add("RegTrans", "CAST(r.RegNumber AS varchar(10))+CASE WHEN EXISTS(SELECT * FROM tbINVTransaction WHERE RegNumber=r.RegNumber AND TransactionNumber<>1) THEN '-'+CAST(TransactionNumber AS varchar(10)) ELSE '' END")
                .Add("Warehouse", "w.WarehouseID")
                .Add("Reference", Nothing)
                .Add("InvoiceDate", "t.DocumentDate")
                .Add("InvoiceNumber", "t.Document")
                .Add("Amount", "t.InvoiceAmount")
            End With
            TimelineDisplayColumns = New List(Of String)
            With TimelineDisplayColumns
                .Add("r.RegNumber")
                .Add("TransactionNumber")
                .Add("w.WarehouseID")
                .Add("Reference")
                .Add("t.Document")
            End With
            ' Same joins and filters as receipts, except for Source 'L' and no join to tbPO.
            BaseSQL = $"tbINVRegister AS r INNER JOIN tbINVTransaction AS t ON t.RegNumber=r.RegNumber AND t.{"GUIDVendor"}=@IDVendor LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=t.GUIDWarehouse WHERE r.PostedToINV=1 AND r.VoidedBy IS NULL AND r.Source='L'"
            list.Add(New UnionTypeDefinition("L", "Landed Cost", BaseSQL, AllColumns, TimelineDisplayColumns))
        End If

        ' Passing "@IDVendor" lets the activity definitions bind to the same parameter name as the
        ' definitions built above.
        AddActivityTimelineInfo(list, m_User, DataPresentationTypes.Vendor, "@IDVendor")
        Return list
    End Function


    ''' <summary>
    ''' Gets the list of record types that can be displayed in the timeline for
    ''' the "Vendor" view.
    ''' </summary>
    Public Function GetVendorTimelineTypes() As List(Of Tuple(Of String, String))
        ' The result lists the types of whatever definitions _VendorTimelineInfo holds.
        Return GetTimelineTypes(_VendorTimelineInfo)
    End Function


    ''' <summary>
    ''' Gets a <see cref="DataSet"/> for an activity, including
    '''	 - activity record
    '''	 - related items
    '''	 - activity line items
    '''	 - material line items
    ''' </summary>
    ''' <param name="GUIDIssue">
    ''' GUID of activity to get
    ''' </param>
    ''' <returns>
    ''' Promise for a <see cref="DataSet"/> object
    ''' </returns>
    Public Async Function GetActivityDetailAsync(ByVal GUIDIssue As Guid) As Task(Of DataSet)

        Const ActivityTable As String = "Activity"

        Dim ds As New DataSet
        ' Every query below and the custom-fields read run one after another on this single
        ' connection. The Using block disposes it on exit, including when an exception escapes.
        Dim sqlConn As SqlConnection = m_User.OpenDBConnectionADODotNet()

        Using sqlConn
            '// Activity
            Using sqlComm As New SqlCommand("SELECT a.*,(SELECT Email FROM BusinessActivityRelatedItems WHERE GUIDIssue=a.GUIDIssue AND PrimaryReference=1) AS PrimaryXrefEmail FROM BusinessActivity AS a WHERE GUIDIssue=@GUIDIssue", sqlConn)
                sqlComm.Parameters.AddWithValue("@GUIDIssue", GUIDIssue)
                ' ConfigureAwait(False) means the code after each await may run off the caller's
                ' synchronization context.
                Using sqlReader As SqlDataReader = Await sqlComm.ExecuteReaderAsync().ConfigureAwait(False)
                    ' Tables.Add creates the named table, and Load builds its columns from the
                    ' reader's schema.
                    ds.Tables.Add(ActivityTable).Load(sqlReader)
                End Using
            End Using

            '// Related Items
            Using sqlComm As New SqlCommand("SELECT r.*,x.Icon AS IconIndex,CASE r.XrefType WHEN 'CL' THEN c.GUIDCustomer WHEN '#' THEN ils.GUIDProduct ELSE r.GUIDLink END AS GUIDLinkTarget,it.RegNumber FROM BusinessActivityRelatedItems AS r LEFT JOIN tbIssueExternalLinkType AS x ON r.XrefType='L' AND x.GUIDIssueExternalLinkType=r.GUIDIssueExternalLinkType LEFT JOIN tbINVTransaction AS it ON r.XrefType='INV' AND it.GUIDINVTransaction=r.GUIDLink LEFT JOIN tbINVLotSerial AS ils ON r.XrefType='#' AND ils.GUIDINVLotSerial=r.GUIDLink LEFT JOIN tbCustomerShip AS c ON r.XrefType='CL' AND c.GUIDLocation=r.GUIDLink WHERE GUIDIssue=@GUIDIssue ORDER BY TreePosition", sqlConn)
                sqlComm.Parameters.AddWithValue("@GUIDIssue", GUIDIssue)
                Using sqlReader As SqlDataReader = Await sqlComm.ExecuteReaderAsync().ConfigureAwait(False)
                    ds.Tables.Add("RelatedItems").Load(sqlReader)
                End Using
            End Using

            '// Items
            Using sqlComm As New SqlCommand("SELECT /* Line 1 */" +
                                            "[Billed]=CAST(CASE WHEN d.[GUIDOrder] IS NULL THEN 0 ELSE 1 END AS BIT)," +
                                            "[Date]=d.[ActivityDate]," +
                                            "[Employee]=[EmployeeID]," +
                                            "[LaborItem]=d.[ProductID]," +
                                            "[Time]=d.[QtyOrdered]/d.[DisplayUnitFactor]," +
                                            "[Unit]=d.[DisplayUnit]," +
                                            "[Billing]=CASE d.[BillingType] WHEN 'S' THEN 'Std' WHEN 'NC' THEN 'N/C' WHEN 'NB' THEN 'N/B' END," +
                                            "[Tax]=t.[Name]," +
                                            "d.[Reference]," +
                                            "[WorkDescription]=d.[SpecialInstructions]" +
                                            "/* Line 2 */" +
                                            ",[ItemDescription]=d.[Description]," +
                                            "[WH]=w.[WarehouseID]," +
                                            "[PrCd]=d.[PriceCode]," +
                                            "[Price]=d.[DisplayPrice]," +
                                            "[PrUnit]=d.[PriceUnit]," +
                                            "[DiscPercent]=d.[LineDiscountPct]," +
                                            "[Amount]=d.[DisplayAmount]" +
                                            "/* Line 3 */" +
                                            ",d.[Note] " +
                                            "FROM [tbOrderDetail] d " +
                                            "LEFT JOIN [tbWarehouse] w ON w.[GUIDWarehouse]=d.[GUIDWarehouse] " +
                                            "LEFT JOIN [tbTaxCode] t ON t.[GUIDTaxCode]=d.[GUIDTaxCode] " +
                                            "LEFT JOIN [tbEmployee] e ON e.[GUIDEmployee]=d.[GUIDEmployee] " +
                                            "WHERE d.[GUIDIssue]=@GUIDIssue AND d.[LineType]='C' " +
                                            "ORDER BY d.[ActivityDate]", sqlConn)
                sqlComm.Parameters.AddWithValue("@GUIDIssue", GUIDIssue)
                ' The SQL text is captured before execution so the catch block can report it.
                Dim SQL = sqlComm.ToSQL
                Try
                    Using sqlReader As SqlDataReader = Await sqlComm.ExecuteReaderAsync().ConfigureAwait(False)
                        ds.Tables.Add("TimeItems").Load(sqlReader)
                    End Using
                Catch ex As Exception
                    Dim ErrorDesc As String = "Error: " & ex.SimpleStack & Environment.NewLine & "SQL:" & Environment.NewLine & SQL
                    ErrorDesc.DebugPrint()
                    Throw New Exception(ErrorDesc, ex)
                End Try
            End Using

            '// Materials
            Using sqlComm As New SqlCommand("SELECT /* Line 1 */" +
                                                "[Billed]=CAST(CASE WHEN d.[GUIDOrder] IS NULL THEN 0 ELSE 1 END AS BIT)," +
                                                "d.[ProductID]," +
                                                "[WH]=w.[WarehouseID]," +
                                                "[QtyOrdered]=d.[QtyOrdered]/d.[DisplayUnitFactor]," +
                                                "[Unit]=d.[DisplayUnit]," +
                                                "d.[Reference]," +
                                                "[PrCd]=d.[PriceCode]," +
                                                "[PrUnit]=d.[PriceUnit]," +
                                                "[Price]=d.[DisplayPrice]," +
                                                "[DiscPercent]=d.[LineDiscountPct]," +
                                                "[Tax]=t.[Name]," +
                                                "[Amount]=d.[DisplayAmount]" +
                                                "/* Line 2 */" +
                                                ",[ItemDescription]=d.[Description]," +
                                                "d.[SpecialInstructions]" +
                                                "/* Line 3 */" +
                                                ",d.[Note] " +
                                                "FROM [tbOrderDetail] d " +
                                                "LEFT JOIN [tbWarehouse] w ON w.[GUIDWarehouse]=d.[GUIDWarehouse] " +
                                                "LEFT JOIN [tbTaxCode] t ON t.[GUIDTaxCode]=d.[GUIDTaxCode] " +
                                                "WHERE d.[GUIDIssue]=@GUIDIssue AND d.[LineType]<>'C' " +
                                                "ORDER BY d.[ActivityDate]", sqlConn)
                sqlComm.Parameters.AddWithValue("@GUIDIssue", GUIDIssue)
                Dim SQL = sqlComm.ToSQL
                Try
                    Using sqlReader As SqlDataReader = Await sqlComm.ExecuteReaderAsync().ConfigureAwait(False)
                        ds.Tables.Add("MaterialItems").Load(sqlReader)
                    End Using
                Catch ex As Exception
                    Dim ErrorDesc As String = "Error: " & ex.SimpleStack & Environment.NewLine & "SQL:" & Environment.NewLine & SQL
                    ErrorDesc.DebugPrint()
                    Throw New Exception(ErrorDesc, ex)
                End Try
            End Using

            ' Custom fields must be read here, while the shared connection is still open inside
            ' the Using block.
            Dim CFTable As DataTable = Await GetCustomFields(sqlConn, "Issue", "GUIDIssue", GUIDIssue).ConfigureAwait(False)
            ds.Tables.Add(CFTable)

        End Using
        ' The DataSet holds Activity, RelatedItems, TimeItems and MaterialItems plus the
        ' custom-fields table. Each may be empty, for example Activity when the GUID matches no
        ' activity.
        Return ds
    End Function

End Class

End Namespace
