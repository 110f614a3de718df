' Holds column lists and SQL fragments for several record types, and builds each user's set of
' customer timeline types. Each timeline type is a UnionTypeDefinition with a type key, a caption,
' a FROM-and-WHERE table expression bound to @IDCustomer, a map from shared output column names to
' SQL expressions, and the columns to search. The constructor stores the user first, because
' GetCustomerTimelineInfo reads that user's permissions and salesperson restriction to choose
' which types appear and how their rows are narrowed. UnionCountSQL turns a chosen set of those
' definitions into one summed count query, and shared helpers format phone digits, sort keys,
' addresses, search matches and date ranges.
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivate.DataPresentation.GlobalTypes
Imports ACCTivateApp.Common

Namespace ACCTivateApp.ACCTivate.DataPresentation
    Partial Public Class Queries
        Private Const ActivitySearchColumns As String = "ActivityID, Status, Description, RelatedItemName, RelatedItemDescription," _
          & "RelatedItemContactName, RelatedItemPhone, RelatedItemEmail, Reference, Reference2, StatusLabel"
        ''' <summary>
        ''' Activities use the same string for their additional columns as for searching, so a
        ''' change to ActivitySearchColumns changes both.
        ''' </summary>
        Private Shared ReadOnly ActivityAdditionalColumns As String = ActivitySearchColumns
        ''' <summary>
        ''' Each PanelColumns or ListColumns array in this block has five entries and starts with
        ''' the type's GUID column; the literal "NULL" fills a slot that a type has no column for.
        ''' </summary>
        Public Shared ReadOnly ActivityPanelColumns() As String = {"GUIDIssue", "ActivityID", "Status", "Description", "StatusLabel"}

        ''' <summary>
        ''' SQL_PhoneDigits returns text that starts with its own comma, so it is joined straight
        ''' after Phone with no separator, and the list carries on from ",City".
        ''' </summary>
        Private Shared ReadOnly CustomerAdditionalColumns As String = "CustomerID,CompanyName,Email,Phone" & SQL_PhoneDigits("Phone", "PhoneDigits") _
        & ",City,State,Zip,Country,CreditStatus,CurrencyCode"
        Public Shared CustomerPanelColumns As String() = {"GUIDCustomer", CustomerSortColumn, "BalDue", "CompanyName", "CreditStatus"}

        Private Shared ReadOnly InvoiceAdditionalColumns As String = "InvoiceNumber, CustomerID, BillToName, ContactName, ContactEmailAddress, ContactPhoneNumber" _
        & SQL_PhoneDigits("ContactPhoneNumber", "PhoneDigits") & ",BillToCity, BillToState, BillToCountry,InvoiceNumberSort"
        Public Shared ReadOnly InvoiceListColumns() As String = {"GUIDInvoice", "InvoiceNumber", "Balance", CustomerSortColumn, "NULL"}

        ''' <summary>
        ''' OrderSort left-pads OrderNumber with zeros to 40 characters (see OrderNumberSort), so
        ''' digit-only order numbers sort as numbers even though the column is text.
        ''' </summary>
        Private Shared ReadOnly OrderAdditionalColumns As String = "OrderNumber,OrderDate,CustomerID,SoldToName,ContactName,ContactEmailAddress,ContactPhoneNumber" _
         & SQL_PhoneDigits("ContactPhoneNumber", "PhoneDigits") & ",SoldToCity,SoldToState,SoldToCountry," _
         & OrderNumberSort("OrderNumber") & " AS OrderSort,StatusLabel"
        Public Shared ReadOnly OrderListColumns() As String = {"GUIDOrder", "OrderNumber", "OrderStatusDescription", CustomerSortColumn, "StatusLabel"}

        ''' <summary>
        ''' PO and PO invoice additional columns likewise reuse POSearchColumns and
        ''' POInvoiceSearchColumns unchanged.
        ''' </summary>
        Private Shared ReadOnly POAdditionalColumns As String = POSearchColumns
        Public Shared ReadOnly POPanelColumns() As String = {"GUIDPO", "PONumber", "POStatusDescription", "VendorID", "StatusLabel"}

        Private Shared ReadOnly POInvoiceAdditionalColumns As String = POInvoiceSearchColumns
        Public Shared ReadOnly POInvoicePanelColumns() As String = {"GUIDPOInvoice", "InvoiceNumber", "Balance", "VendorID", "NULL"}

        Public Shared ReadOnly ProductListColumns() As String = {"GUIDProduct", "ProductID", "ListPrice", "Description", "StatusLabel"}

        ''' <summary>
        ''' RegDesc turns the one-letter TransactionType into a label, so 'R' becomes 'Receipt'; a
        ''' code not listed falls through as the raw letter.
        ''' </summary>
        Private Shared ReadOnly TransactionAdditionalColumns As String = "RegTrans,RegNumber,TransactionNumber,TransactionDate,CASE TransactionType WHEN 'A' THEN 'Adjustment' WHEN 'I' THEN 'Issue' WHEN 'L' THEN 'Landed Cost' WHEN 'N' THEN 'Count' WHEN 'P' THEN 'Assembly' WHEN 'R' THEN 'Receipt' WHEN 'V' THEN 'Balance Adjustment' WHEN 'X' THEN 'Transfer' ELSE TransactionType END AS RegDesc,StatusLabel"
        Public Shared ReadOnly TransactionPanelColumns() As String = {"GUIDINVTransaction", "RegTrans", "TransactionDate", TransactionRegDesc, "StatusLabel"}

        Private Shared ReadOnly VendorAdditionalColumns As String = "VendorID,Address1,Name,City,State,Zip,Country,VendorType AS Type,Phone,StatusLabel" _
            & SQL_PhoneDigits("Phone", "PhoneDigits") & ",CurrencyCode"
        Public Shared VendorPanelColumns As String() = {"GUIDVendor", "VendorID", "NULL", "Balance", "StatusLabel"}

        ''' <summary>
        ''' These two are Shared, so they are built once for the class when it is initialised and
        ''' cannot depend on m_User, unlike the customer, PO, product, vendor and order timelines
        ''' that the constructor builds for each instance.
        ''' </summary>
        Private Shared ReadOnly _ActivityTimelineInfo As List(Of UnionTypeDefinition) = GetActivityTimelineInfo()
        Private Shared ReadOnly _InvoiceTimelineInfo As List(Of UnionTypeDefinition) = GetInvoiceTimelineInfo()

        ''' <summary>
        ''' Adds types in a fixed order: orders, credits and quotes, each only when that permission
        ''' is not DataAccess; then charges, notes and email, payments and shipments for every user;
        ''' then paid and open invoices under ViewInvoice; and activities last. Every table
        ''' expression ends inside its WHERE clause, so UnionCountSQL can append AND conditions to
        ''' it.
        ''' </summary>
        Private Function GetCustomerTimelineInfo() As List(Of UnionTypeDefinition)
            Dim List As New List(Of UnionTypeDefinition)
            Dim FieldMap As Dictionary(Of String, String)
            Dim SearchCols As List(Of String)
            Dim TableExpression As String
            Dim SalespersonQualifier As String = ""
            ' With the restriction on, orders, quotes, credits and invoices gain a salesperson
            ' test against @SalespersonPK, so the caller must supply that parameter. Charges,
            ' notes, payments and shipments are never narrowed this way.
            If m_User.RestrictBySalesperson Then
                SalespersonQualifier = String.Format(" AND o.{0}=@SalespersonPK", "GUIDSalesperson")
            End If

            If m_User.GetAccessPermission("OrderProcessing", "Order") <> DataAccess Then
                ' Keys compare case-insensitively, so 'guid' and 'GUID' name the same output
                ' column, and adding both would throw.
                FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
                With FieldMap
                    .Add("RecordType", "'O'")
                    .Add("GUID", "GUIDOrder")
                    .Add("SortTimestamp", "OrderDate")
                    .Add("Type", Nothing)
                    .Add("TypeDesc", "CASE Type WHEN 'O' THEN 'Order' WHEN 'S' THEN 'Svc Order' ELSE 'Order' END")
                    .Add("EntryDate", Nothing)
                    .Add("StatusDate", Nothing)
                    .Add("RequestedShipDate", Nothing)
                    .Add("ShipmentPromisedDate", Nothing)
                    .Add("DontShipBefore", Nothing)
                    .Add("DontShipAfter", Nothing)
                    .Add("OrderNumber", Nothing)
                    .Add("OrderStatus", Nothing)
                    ' The status letter becomes a label, so 'K' shows as 'Backordered'; a code not
                    ' listed yields an empty string rather than the letter.
                    .Add("OrderStatusDesc", "CASE OrderStatus WHEN 'Q' THEN 'Quote' WHEN '?' THEN 'Rejected' WHEN 'B' THEN 'Booked' WHEN 'S' THEN 'Scheduled' WHEN 'K' THEN 'Backordered' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END")
                    .Add("TotalAmount", Nothing)
                    .Add("WorkflowStatus", "w.Description")
                    .Add("ContactName", Nothing)
                    .Add("SalespersonID", Nothing)
                    .Add("PO", Nothing)
                End With
                SearchCols = New List(Of String)
                With SearchCols
                    .Add("OrderNumber")
                    .Add("ContactName")
                    .Add("SalespersonID")
                    .Add("PO")
                End With
                ' Type IN ('O','S') keeps regular and service orders. Quotes (Type 'Q') come from
                ' the same table in their own entry below, so the two sets never overlap.
                TableExpression = "tbOrders AS o LEFT JOIN tbSalespersonInfo AS s ON s.GUIDSalesperson=o.GUIDSalesperson LEFT JOIN tbOrderWorkFlowStatus AS w ON w.GUIDOrderWorkFlowStatus=o.GUIDOrderWorkFlowStatus WHERE GUIDCustomer=@IDCustomer AND Type IN ('O','S')" & SalespersonQualifier
                List.Add(New UnionTypeDefinition("O", "Orders", TableExpression, FieldMap, SearchCols))
            End If

            If m_User.GetAccessPermission("OrderProcessing", "CreditMemo") <> DataAccess Then
                FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
                With FieldMap
                    .Add("RecordType", "'CR'")
                    .Add("GUID", "i.GUIDOrder")
                    .Add("SortTimestamp", "cs.TransactionDate")
                    .Add("Type", "DocumentTypeID")
                    .Add("TypeDesc", "'Credit'")
                    .Add("OrderNumber", "i.OrderNumber")
                    .Add("TotalAmount", "cs.ForeignAmount")
                    .Add("Balance", "cs.ForeignBalance")
                    .Add("ContactName", "i.ContactName")
                    .Add("SalespersonID", "i.SalespersonID")
                End With
                SearchCols = New List(Of String)
                With SearchCols
                    .Add("i.OrderNumber")
                    .Add("i.ContactName")
                    .Add("i.SalespersonID")
                End With
                ' Credits are CustomerStatement rows of DocumentTypeID 'C' joined to their
                ' invoice, which is aliased i. The salesperson test is therefore rewritten from o.
                ' to i. so it reads the invoice's salesperson.
                TableExpression = "CustomerStatement AS cs INNER JOIN tbInvoice AS i ON i.GUIDInvoice=cs.GUIDTransaction LEFT JOIN tbSalespersonInfo AS s ON s.GUIDSalesperson=i.GUIDSalesperson WHERE cs.GUIDCustomer=@IDCustomer AND cs.DocumentTypeID='C'" & SalespersonQualifier.Replace("o.", "i.")
                List.Add(New UnionTypeDefinition("CR", "Credits", TableExpression, FieldMap, SearchCols))
            End If

            If m_User.GetAccessPermission("OrderProcessing", "Quote") <> DataAccess Then
                FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
                With FieldMap
                    .Add("RecordType", "'O'")
                    .Add("GUID", "GUIDOrder")
                    .Add("SortTimestamp", "OrderDate")
                    .Add("Type", Nothing)
                    .Add("TypeDesc", "'Quote'")
                    .Add("EntryDate", Nothing)
                    .Add("StatusDate", Nothing)
                    .Add("RequestedShipDate", Nothing)
                    .Add("ShipmentPromisedDate", Nothing)
                    .Add("DontShipBefore", Nothing)
                    .Add("DontShipAfter", Nothing)
                    .Add("OrderNumber", Nothing)
                    .Add("OrderStatus", Nothing)
                    .Add("OrderStatusDesc", "CASE OrderStatus WHEN 'Q' THEN 'Quote' WHEN '?' THEN 'Rejected' WHEN 'B' THEN 'Booked' WHEN 'S' THEN 'Scheduled' WHEN 'K' THEN 'Backordered' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END")
                    .Add("TotalAmount", Nothing)
                    .Add("WorkflowStatus", "w.Description")
                    .Add("ContactName", Nothing)
                    .Add("SalespersonID", Nothing)
                    .Add("PO", Nothing)
                End With
                SearchCols = New List(Of String)
                With SearchCols
                    .Add("OrderNumber")
                    .Add("ContactName")
                    .Add("SalespersonID")
                    .Add("PO")
                End With
                TableExpression = "tbOrders AS o LEFT JOIN tbSalespersonInfo AS s ON s.GUIDSalesperson=o.GUIDSalesperson LEFT JOIN tbOrderWorkFlowStatus AS w ON w.GUIDOrderWorkFlowStatus=o.GUIDOrderWorkFlowStatus WHERE GUIDCustomer=@IDCustomer AND Type='Q'" & SalespersonQualifier
                ' Quotes reuse RecordType 'O' and the order field map. They differ only in
                ' TypeDesc, the Type='Q' filter and the TypeKey 'OQ', which is the key a type
                ' filter selects them by.
                List.Add(New UnionTypeDefinition("OQ", "Quotes", TableExpression, FieldMap, SearchCols))
            End If

            FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With FieldMap
                .Add("RecordType", "'C'")
                .Add("GUID", "GUIDCharge")
                .Add("SortTimestamp", "TxnDate")
                .Add("Type", Nothing)
                .Add("TypeDesc", Nothing)
                .Add("RefNumber", Nothing)
                .Add("TotalAmount", "Amount")
                .Add("Balance", "BalanceRemaining")
                .Add("Memo", "Description")
            End With
            SearchCols = New List(Of String)
            With SearchCols
                .Add("RefNumber")
                .Add("Description")
                .Add("TypeDesc")
            End With
            ' TypeDesc is computed inside a derived table so the outer WHERE and the search
            ' condition, which lists TypeDesc, can refer to it; a SELECT alias cannot be used in
            ' the WHERE of the same query level. Charge types not listed show as 'Unknown'.
            TableExpression = "(SELECT *,CASE Type WHEN 'S' THEN 'Statement' WHEN 'F' THEN 'CC Refund' WHEN 'K' THEN 'Check' WHEN 'D' THEN 'Deposit' WHEN 'J' THEN 'Journal' ELSE 'Unknown' END AS TypeDesc FROM tbCharge) AS c WHERE GUIDCustomer=@IDCustomer"
            List.Add(New UnionTypeDefinition("C", "Charges", TableExpression, FieldMap, SearchCols))

            FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With FieldMap
                ' RecordType comes from DocType itself, so each row reports 'E' or 'N', as allowed
                ' by the filter below, rather than one fixed code.
                .Add("RecordType", "DocType")
                .Add("GUID", "GUIDNotes")
                .Add("SortTimestamp", "DateAdded")
                .Add("Note", Nothing)
                .Add("AddedBy", Nothing)
                .Add("ReminderDate", Nothing)
                .Add("AssignedTo", Nothing)
                ' ReminderOverdue is 1 only while the reminder date is before the database
                ' server's current time and the note is not completed. A NULL ReminderDate gives
                ' 0, because the comparison is not true.
                .Add("ReminderOverdue", "CAST(CASE WHEN ReminderDate < GETDATE() AND Completed=0 THEN 1 ELSE 0 END AS bit)")
                .Add("NoteCompleted", "Completed")
                .Add("Priority", Nothing)
                .Add("EmailSubject", Nothing)
                .Add("EmailTo", Nothing)
                .Add("EmailFrom", Nothing)
                ' HasAttachment is 1 when any tbDocument row links to this note with the note's
                ' DocType as LinkType; otherwise COALESCE turns the empty result into 0.
                .Add("HasAttachment", "CAST(COALESCE((SELECT 1 WHERE EXISTS(SELECT * FROM tbDocument WHERE GUIDLink=n.GUIDNotes And LinkType=n.DocType)),0) AS bit)")
            End With
            SearchCols = New List(Of String)
            With SearchCols
                .Add("Note")
                .Add("EmailSubject")
                .Add("EmailTo")
                .Add("EmailFrom")
            End With
            ' Only notes linked to the customer and filed under the Account, Customer or Lead note
            ' types are included. The enum values are written into the SQL as quoted literals, not
            ' as parameters.
            TableExpression = String.Format("tbNotes AS n WHERE GUIDLink=@IDCustomer AND DocType IN ('E','N') AND NoteType IN ('{0}','{1}','{2}')", NoteType.Account, NoteType.Customer, NoteType.Lead)
            List.Add(New UnionTypeDefinition("N", "Notes and Email", TableExpression, FieldMap, SearchCols))


            FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With FieldMap
                .Add("RecordType", "'P'")
                .Add("GUID", "GUIDCustomerPayment")
                .Add("SortTimestamp", "TxnDate")
                .Add("PayMethod", "PaymentMethod")
                .Add("RefNumber", Nothing)
                .Add("TotalAmount", Nothing)
                .Add("ForeignTotalAmount", Nothing)
                ' For payments, Balance is the part of the payment in foreign currency that has
                ' not yet been applied.
                .Add("Balance", "ForeignUnappliedAmount")
                .Add("Memo", Nothing)
            End With
            SearchCols = New List(Of String)
            With SearchCols
                .Add("PaymentMethod")
                .Add("RefNumber")
                .Add("Memo")
            End With
            TableExpression = "CustomerPayment WHERE GUIDCustomer=@IDCustomer"
            List.Add(New UnionTypeDefinition("P", "Payments", TableExpression, FieldMap, SearchCols))

            FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            With FieldMap
                .Add("RecordType", "'S'")
                .Add("GUID", "s.GUIDShipment")
                .Add("SortTimestamp", "s.ShipmentDate")
                .Add("Carrier", "s.Carrier")
                .Add("CarrierService", "s.CarrierService")
                .Add("GrossWeight", "s.GrossWeight")
                .Add("GrossWeightUnit", "s.GrossWeightUnit")
                ' NumPacks counts pack rows for each shipment with a correlated subquery, so a
                ' shipment with no packs gets 0.
                .Add("NumPacks", "(SELECT COUNT(*) FROM tbShipmentPack AS p WHERE p.GUIDShipment=s.GUIDShipment)")
            End With
            SearchCols = New List(Of String)
            With SearchCols
                .Add("s.Carrier")
                .Add("s.CarrierService")
            End With
            TableExpression = "tbShipment AS s WHERE s.GUIDCustomer=@IDCustomer"
            List.Add(New UnionTypeDefinition("S", "Shipments", TableExpression, FieldMap, SearchCols))

            ' Invoices are split on CustomerStatement.ForeignBalance into two types. A balance at
            ' or below zero counts as paid and above zero as open, so each invoice lands in
            ' exactly one of them; invoices of Type 'R' are left out of both.
            If m_User.GetAccessPermission("OrderProcessing", "ViewInvoice") <> DataAccess Then
                FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
                With FieldMap
                    .Add("RecordType", "'I'")
                    .Add("GUID", "cs.GUIDTransaction")
                    .Add("SortTimestamp", "cs.TransactionDate")
                    .Add("InvoiceNumber", "cs.DocumentID")
                    .Add("OrderNumber", "o.OrderNumber")
                    .Add("GUIDOrder", "o.GUIDOrder")
                    .Add("DueDate", "NULL")
                    .Add("TotalAmount", "cs.ForeignAmount")
                    .Add("Balance", "cs.ForeignBalance")
                    .Add("TrackingNumber", "i.TrackingNumber")
                    .Add("PO", "i.PO")
                End With
                SearchCols = New List(Of String)
                With SearchCols
                    .Add("cs.DocumentID")
                    .Add("o.OrderNumber")
                End With
                ' The paid entry reports DueDate as NULL, while the open one below reads
                ' cs.DueDate. The salesperson test keeps its o. prefix, so here it checks the
                ' salesperson of the order reached through the LEFT JOIN.
                TableExpression = "CustomerStatement AS cs INNER JOIN tbInvoice AS i ON i.GUIDInvoice=cs.GUIDTransaction LEFT JOIN tbOrders AS o ON o.GUIDOrder=i.GUIDOrder WHERE i.Type<>'R' AND cs.ForeignBalance<=0 AND cs.GUIDCustomer=@IDCustomer" & SalespersonQualifier
                List.Add(New UnionTypeDefinition("IP", "Invoices (Paid)", TableExpression, FieldMap, SearchCols))
                FieldMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
                With FieldMap
                    .Add("RecordType", "'I'")
                    .Add("GUID", "cs.GUIDTransaction")
                    .Add("SortTimestamp", "cs.TransactionDate")
                    .Add("InvoiceNumber", "cs.DocumentID")
                    .Add("OrderNumber", "o.OrderNumber")
                    .Add("GUIDOrder", "o.GUIDOrder")
                    .Add("DueDate", "cs.DueDate")
                    .Add("TotalAmount", "cs.ForeignAmount")
                    .Add("Balance", "cs.ForeignBalance")
                    .Add("TrackingNumber", "i.TrackingNumber")
                    .Add("PO", "i.PO")
                End With
                SearchCols = New List(Of String)
                With SearchCols
                    .Add("cs.DocumentID")
                    .Add("o.OrderNumber")
                End With
                TableExpression = "CustomerStatement AS cs INNER JOIN tbInvoice AS i ON i.GUIDInvoice=cs.GUIDTransaction LEFT JOIN tbOrders AS o ON o.GUIDOrder=i.GUIDOrder WHERE i.Type<>'R' AND cs.ForeignBalance>0 AND cs.GUIDCustomer=@IDCustomer" & SalespersonQualifier
                List.Add(New UnionTypeDefinition("IO", "Invoices (Open)", TableExpression, FieldMap, SearchCols))
            End If

            ' Activities are added last for every user and use the same @IDCustomer parameter as
            ' the rest of the list.
            AddActivityTimelineInfo(List, m_User, ACCTivateAppInterfaces.DataPresentationTypes.Customer, "@IDCustomer")
            Return List
        End Function

        ''' <summary>
        ''' Reads the list built in the constructor, so the types returned reflect the permissions
        ''' of the user passed there.
        ''' </summary>
        Public Function GetCustomerTimelineTypes() As List(Of Tuple(Of String, String))
            Return GetTimelineTypes(_CustomerTimelineInfo)
        End Function

        <CLSCompliant(False)>
        Public Sub New(User As ACCTivateAppInterfaces.IUser)
            ' m_User must be set before the timeline lists are built, because
            ' GetCustomerTimelineInfo reads its permissions and salesperson restriction.
            m_User = User
            _CustomerTimelineInfo = GetCustomerTimelineInfo()
            _POTimelineInfo = GetPOTimelineInfo()
            _ProductTimelineInfo = GetProductTimelineInfo()
            _VendorTimelineInfo = GetVendorTimelineInfo()
            _OrderTimelineInfo = GetOrderTimelineInfo()
        End Sub

        ''' <summary>
        ''' Produces a column, starting with a comma, that strips '-', '.', space, '(' and ')' from
        ''' a field, so '(01) 2-3.4' becomes '01234'. The default form uses [alias]=expression
        ''' syntax and brackets each part of a dotted name, turning 'c.Phone' into [c].[Phone]. The
        ''' UseVelvatraSyntax form uses expression AS alias, with the alias run through QuotedText.
        ''' </summary>
        Private Shared Function SQL_PhoneDigits(FieldName As String, NewFieldName As String, Optional UseVelvatraSyntax As Boolean = False) As String
            If UseVelvatraSyntax Then
                Return ",REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(" & FieldName & ",'-',''),'.',''),' ',''),'(',''),')','') AS " & NewFieldName.QuotedText("""", False, False)
            Else
                Return ",[" & NewFieldName & "]=REPLACE(REPLACE(REPLACE(REPLACE(REPLACE([" & Replace(FieldName, ".", "].[") & "],'-',''),'.',''),' ',''),'(',''),')','')"
            End If
        End Function

        ''' <summary>
        ''' Prefixes 40 zeros and keeps the rightmost 40 characters. Order number '123' becomes 37
        ''' zeros followed by '123', which as text sorts after '99' padded the same way. FldPrefix
        ''' is pasted directly before the column name, so it must include its own dot, as in 'o.'.
        ''' </summary>
        Private Shared Function OrderNumberSort(OrderColumnName As String, Optional FldPrefix As String = "") As String
            Return String.Format("RIGHT('{0}'+{1}{2},{3})", New String("0"c, 40), FldPrefix, OrderColumnName, 40)
        End Function

        Private Shared Function FullAddressSimple(Address As String, Address2 As String, Address3 As String, Address4 As String, City As String, State As String, Zip As String, Country As String) As String
            ' The city line is built piece by piece: city and state join with ', ', city and zip
            ' alone with one space, and state and zip with two spaces. City 'A', State 'B', Zip
            ' '1' gives 'A, B  1', while City 'A' and Zip '1' alone give 'A 1'. JoinLines receives
            ' it as one line between the street lines and the country.
            Dim CityStateZip As String = City
            'City, State Zip=3,  City, Other, State Zip=4 , City Zip=1 (Can StateOrProv be missing in some countries?)
            If City <> "" AndAlso State <> "" Then CityStateZip &= ", " Else If City <> "" AndAlso Zip <> "" Then CityStateZip &= " "
            CityStateZip &= State
            If State <> "" AndAlso Zip <> "" Then CityStateZip &= "  "
            CityStateZip &= Zip
            Return JoinLines(Address, Address2, Address3, Address4, CityStateZip, Country)
        End Function

        'Open DB Connection if query is NOT being run in VELVATRA
        Private Function OpenDBConnection(InVELVATRA As Boolean) As System.Data.Common.DbConnection
            ' Returns Nothing in VELVATRA; callers must not pass that result on to NewDBCommand.
            If InVELVATRA Then
                Return Nothing
            Else
                Return m_User.OpenDBConnectionADODotNet()
            End If
        End Function

        ''' <summary>
        ''' Only a SqlConnection is accepted. Anything else, including the Nothing that
        ''' OpenDBConnection returns in VELVATRA, raises ArgumentException, because TypeOf on
        ''' Nothing is False.
        ''' </summary>
        Private Function NewDBCommand(SQL As String, cn As System.Data.Common.DbConnection) As System.Data.Common.DbCommand
            Dim cmd As System.Data.Common.DbCommand

            If TypeOf cn Is System.Data.SqlClient.SqlConnection Then
                cmd = New System.Data.SqlClient.SqlCommand(SQL, DirectCast(cn, System.Data.SqlClient.SqlConnection))
            Else
                Throw New ArgumentException("Cn must be a SqlConnection Or PsqlConnection", "cn")
            End If

            ' A CommandTimeout of 0 lets the command run with no time limit.
            cmd.CommandTimeout = 0
            Return cmd
        End Function

        ''' <summary>
        ''' Matches the filter type on the enum member's name. [Default] is bracketed because
        ''' DEFAULT is a reserved word in T-SQL. ExecuteScalar returns the first column of the first
        ''' row and Nothing when no filter is marked default. Using disposes the command and the
        ''' connection even when the query throws.
        ''' </summary>
        Public Function GetDefaultFilterExpression(ItemType As ACCTivateAppInterfaces.DataPresentationTypes) As String
            Using cn = m_User.OpenDBConnectionADODotNet,
                cmd = New SqlClient.SqlCommand("SELECT Definition FROM tbPresentationFilter WHERE FilterType=@FilterType AND [Default]=1", cn)
                cmd.Parameters.AddWithValue("@FilterType", ItemType.ToString)
                Return cmd.ExecuteScalar
            End Using
        End Function

        Public Function GetListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As ACCTivateAppInterfaces.IAdhocFilter, FilterTextColumns As String, DefaultSortOrder As String, ListData As String(), AdditionalColumns As String, AdditionalOuterColumns As String, AdditionalFilter As String, AdditionalParameters As List(Of System.Data.IDbDataParameter), TableExpression As String, LocalFiltering As Boolean, InVELVATRA As Boolean, CancellationToken As System.Threading.CancellationToken) As Task(Of List(Of ListItem))

            ' Forwards every argument unchanged and passes Nothing for the extra parameter that
            ' the longer overload takes just before the cancellation token.
            Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, FilterTextColumns, DefaultSortOrder, ListData,
                                AdditionalColumns, AdditionalOuterColumns, AdditionalFilter, AdditionalParameters, TableExpression,
                                LocalFiltering, InVELVATRA, Nothing, CancellationToken)

        End Function

        ''' <summary>
        ''' Flattens text for single-line display by replacing each CRLF pair with a space. A lone
        ''' LF or CR is kept, and values that are not strings pass through untouched.
        ''' </summary>
        Private Shared Function SingleLine(value As Object) As Object
            If TypeOf value Is String Then
                Return CType(value, String).Replace(vbCrLf, " ")
            Else
                Return value
            End If
        End Function

        ''' <summary>
        ''' Pairs each requested column name with its row value flattened by SingleLine, in the
        ''' order of ColumnList, which is the form GetMatches takes.
        ''' </summary>
        Private Shared Function GetColValues(ColumnList As List(Of String), row As DataRow) As List(Of KeyValuePair(Of String, String))
            Return (From C In ColumnList Select New KeyValuePair(Of String, String)(C, SingleLine(GetRowValue(row, C)))).ToList
        End Function

        ''' <summary>
        ''' Maps each column whose text has at least one highlight region to that text and its
        ''' regions, and omits the other columns. An empty dictionary means nothing matched, while
        ''' Nothing means no search was given. Column names must be unique, because Dictionary.Add
        ''' throws on a repeated key.
        ''' </summary>
        Public Shared Function GetMatches(SearchTerms As SearchTerms, SearchColsValues As List(Of KeyValuePair(Of String, String))) As Dictionary(Of String, Tuple(Of String, List(Of TextRegion)))
            Dim Matches As Dictionary(Of String, Tuple(Of String, List(Of TextRegion)))
            If SearchTerms Is Nothing Then
                Return Nothing
            Else
                Matches = New Dictionary(Of String, Tuple(Of String, List(Of TextRegion)))
                For Each ColValue As KeyValuePair(Of String, String) In SearchColsValues
                    Dim Value As String = ColValue.Value
                    Dim Regions As List(Of TextRegion) = SearchTerms.GetHighlightRegions(New SearchText(Value, False))
                    ' Regions?.Count yields Nothing when no list comes back, and If treats that as
                    ' False, so that case is skipped just like an empty list.
                    If Regions?.Count > 0 Then Matches.Add(ColValue.Key, New Tuple(Of String, List(Of TextRegion))(Value, Regions))
                Next
                Return Matches
            End If
        End Function

        ''' <summary>
        ''' Uses the current culture's short date format. Both dates give 'start to end', only the
        ''' effective date gives 'start or later', only the expiration gives 'end or earlier', and
        ''' neither gives Nothing.
        ''' </summary>
        Public Shared Function FormatEffectiveDate(Effective As Date?, Expiration As Date?) As String
            If Effective.HasValue AndAlso Expiration.HasValue Then
                Return String.Format("{0:d} to {1:d}", Effective, Expiration)
            ElseIf Effective.HasValue Then
                Return String.Format("{0:d} or later", Effective)
            ElseIf Expiration.HasValue Then
                Return String.Format("{0:d} or earlier", Expiration)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Adds up one COUNT(*) per selected timeline type. With types A and B and no search text,
        ''' the result is SELECT (SELECT COUNT(*) FROM &lt;A's table expression&gt;)+(SELECT
        ''' COUNT(*) FROM &lt;B's table expression&gt;).
        ''' </summary>
        Private Shared Function UnionCountSQL(UnionInfo As List(Of UnionTypeDefinition), TypeFilter As List(Of String), LookFor As String) As String
            ' An empty filter list means no type is wanted, so the count is a constant 0. A
            ' Nothing list makes TypeFilter?.Count Nothing, so it skips this test and selects
            ' every type below.
            If TypeFilter?.Count = 0 Then Return "SELECT 0"
            Dim UC As New System.Text.StringBuilder
            Dim UnionFilteredInfo As IEnumerable(Of UnionTypeDefinition)
            ' A list whose first entry is Nothing also selects all types, whatever entries follow
            ' it.
            If TypeFilter Is Nothing OrElse TypeFilter(0) Is Nothing Then
                UnionFilteredInfo = UnionInfo.AsEnumerable
            Else
                ' Otherwise types are picked by TypeKey, such as 'OQ' for customer quotes.
                UnionFilteredInfo = UnionInfo.Where(Function(u) TypeFilter.Contains(u.TypeKey))
            End If
            For Each u As UnionTypeDefinition In UnionFilteredInfo
                If UC.Length > 0 Then UC.Append("+")
                UC.Append("(SELECT COUNT(*) FROM " & u.TableDefinition)
                ' Search text adds an OR of LIKE tests over the type's search columns after the
                ' expression's own WHERE conditions. The parentheses keep the OR from loosening
                ' the customer filter. Only the presence of LookFor is checked here; its value
                ' reaches the server as the @LookFor parameter, not inline.
                If Not String.IsNullOrEmpty(LookFor) Then
                    UC.Append(" AND (")
                    UC.Append(String.Join(" OR ", u.SearchColumns.Select(Function(SearchCol) String.Format("{0} LIKE '%'+@LookFor+'%'", SearchCol))))
                    UC.Append(")")
                End If
                UC.Append(")")
            Next
            ' No type left (the user may see none of them): a constant zero as well.
            If UC.Length = 0 Then Return "SELECT 0"
            Return "SELECT " & UC.ToString
        End Function
    End Class

End Namespace
