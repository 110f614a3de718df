Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.IntacctXML
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Partial Public Class Intacct
    Implements IIntacct

#Region "Event log"
    ''' <summary>
    ''' Local activity log rows of one object type not yet synced, of the operations in the flags, logged on
    ''' or after the cutoff: RecordNo, Operation, ACCTKey, IntacctKey, FromOther, TimeCreated.
    ''' </summary>
    Private Function GetACCTEventLog(CutoffDate As Date, ObjectType As SyncObjectTypes, Operations As EventLogOperationFlags) As DataTable
        Dim Ops As New List(Of String)
        If Operations.HasFlag(EventLogOperationFlags.elofDelete) Then Ops.Add("'D'")
        If Operations.HasFlag(EventLogOperationFlags.elofInsert) Then Ops.Add("'I'")
        If Operations.HasFlag(EventLogOperationFlags.elofUpdate) Then Ops.Add("'U'")
        ' Rows come back in PK order, so callers handle log entries in the order they were logged.
        ' The query runs on m_cn inside the current Transaction.
        Dim cmd As New SqlCommand("SELECT PK AS RecordNo,Operation,GUID AS ACCTKey,OtherID AS IntacctKey,FromOther,TimeCreated FROM tbActivityLog " &
            "WHERE Synced=0 AND ObjectType=@ObjectType AND TimeCreated>=@Cutoff AND Operation IN (" & String.Join(",", Ops) & ") ORDER BY PK", m_cn, Transaction)
        cmd.Parameters.Add("@ObjectType", SqlDbType.Int).Value = ObjectType
        ' A cutoff that ValidSqlDate rejects is replaced by SqlDateTime.MinValue. The TimeCreated
        ' filter then admits every unsynced row of this object type and operation set.
        cmd.Parameters.Add("@Cutoff", SqlDbType.DateTime).Value = If(ValidSqlDate(CutoffDate), CutoffDate, SqlTypes.SqlDateTime.MinValue.Value)
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    ''' <summary>Marks one local activity log row synced; RecordNo -1 (a direct call) and remote log rows have none.</summary>
    Private Sub MarkAsSynced(RecordNo As Integer, ACCTLog As Boolean)
        ' A RecordNo of -1, or a row that came from the remote log, leaves tbActivityLog
        ' untouched. Callers can therefore call this after every entry, whatever its source.
        If RecordNo = -1 OrElse Not ACCTLog Then Return
        Dim cmd As New SqlCommand("UPDATE tbActivityLog SET Synced=1 WHERE PK=@PK", m_cn, Transaction)
        cmd.Parameters.Add("@PK", SqlDbType.Int).Value = RecordNo
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>Marks every pending local activity log row of a record synced.</summary>
    Private Sub MarkACCTAsSynced(ACCTKey As Guid)
        ' This matches on GUID rather than PK, so every pending row for one record is closed at
        ' once, whatever its operation or object type. Rows already synced are not rewritten.
        Dim cmd As New SqlCommand("UPDATE tbActivityLog SET Synced=1 WHERE GUID=@GUID AND Synced=0", m_cn, Transaction)
        cmd.Parameters.Add("@GUID", SqlDbType.UniqueIdentifier).Value = ACCTKey
        cmd.ExecuteNonQuery()
    End Sub
#End Region

#Region "Lists pulled from Intacct"
    Private Function GetIntacctList(Of T)(ObjectName As String, StartDate As Date) As List(Of T)
        Dim req As IntacctRequest = GetIntacctRequest(False)
        req.AppendListQuery(ObjectName, StartDate)
        Dim result As Response.result = req.Submit(True)
        ' A response with no data element yields an empty list rather than Nothing. Result items
        ' of any type other than T are dropped by OfType.
        If result.data Is Nothing Then Return New List(Of T)
        Return GetResultData(result).Items.OfType(Of T).ToList
    End Function

    ''' <summary>
    ''' Brings the rows built from an Intacct list into a local table, matched on KeyColumn, as the terms are
    ''' synced; the local columns are the GUID column and those of the list's table.
    ''' </summary>
    Private Function SyncFromIntacct(TableName As String, DBTable As String, GUIDColumn As String, KeyColumn As String, TimeColumn As String, GetList As Func(Of Date, DataTable)) As Boolean
        Using updater As New IntacctSyncProgressUpdater(m_Session.User, TableName)
            updater.Start(-1)
            ' The updater's CutoffDate is the start date handed to the list builder, so only
            ' entries changed since the last recorded sync are fetched, except where a builder
            ' ignores it.
            Dim dtIntacct As DataTable = GetList(updater.CutoffDate)
            Using SDT As New SyncDT(m_Session)
                ' The local column list is the GUID column followed by each list column whose name
                ' does not start with an underscore. For GL accounts this gives
                ' GUIDAccount,Account,Description,Active,TimeModified.
                Dim Columns = {GUIDColumn}.Concat(From c As DataColumn In dtIntacct.Columns Where Not c.ColumnName.StartsWith("_") Select c.ColumnName)
                ' The adapter reads through the SyncDT connection, not m_cn, and da.Update later
                ' writes through that same connection.
                Dim da As New SqlDataAdapter(New SqlCommand("SELECT " & String.Join(",", Columns) & " FROM " & DBTable, SDT.Connection))
                Dim cb As New SqlCommandBuilder(da)
                Dim dt As New DataTable
                ' FillSchema loads the table's primary key, which the command builder needs to
                ' generate the update and delete commands used by da.Update.
                da.FillSchema(dt, SchemaType.Source)
                da.Fill(dt)
                ' Intacct rows are merged into dt in the FromOther direction and matched on
                ' KeyColumn. Taxes and vendor types pass an empty TimeColumn. The changed rows are
                ' only saved to the database by the da.Update that follows.
                SDT.SyncTable(Of String)(dt, dtIntacct, TableName, DBTable, GUIDColumn, KeyColumn, "", TimeColumn, SyncDT.SyncDirection.FromOther, True, "", SyncDT.SyncOptions.None, Nothing, Nothing)
                da.Update(dt)
            End Using
        End Using
        ' The sync time is recorded only after da.Update returns. An exception anywhere above
        ' skips it, so the next run starts from the older cutoff.
        UpdateSyncTime(TableName)
        Return True
    End Function

    Private Shared Function NewListTable(ParamArray Columns() As String) As DataTable
        Dim dt As New DataTable
        For Each c In Columns
            ' Each spec is either "Name" or "Name:Type". "Active:Boolean" becomes a System.Boolean
            ' column, and a bare "Description" becomes a String column.
            Dim Parts = c.Split(":"c)
            dt.Columns.Add(Parts(0), If(Parts.Length > 1, Type.GetType("System." & Parts(1)), GetType(String)))
        Next
        Return dt
    End Function

    ''' <summary>The books closed in Intacct up to this date; kept as the company's Intacct ClosingDate option.</summary>
    Public Sub SyncClosingDate()
        Dim req As IntacctRequest = GetIntacctRequest(False)
        req.AppendClosedBooksDateQuery()
        Dim result As Response.result = req.Submit(True)
        If result.data Is Nothing Then Return
        ' Only the first DATE item in the result is used. When it converts to no date, the stored
        ' option is left as it was.
        Dim d As Date? = ToDate(GetResultData(result).Items.OfType(Of Response.DATE).FirstOrDefault)
        If d.HasValue Then m_Session.Company.SetOption("Intacct", "ClosingDate", d.Value.ToString("yyyy-MM-dd"))
    End Sub

    Public Function SyncGLAccounts() As Boolean
        Return SyncFromIntacct("GLAccount", "tbGLAccount", "GUIDAccount", "Account", "TimeModified",
            Function(StartDate)
                Dim dt = NewListTable("Account", "Description", "Active:Boolean", "TimeModified:DateTime")
                For Each a In GetIntacctList(Of Response.glaccount)("glaccount", StartDate)
                    ' Only the exact lowercase status "active" yields True. Any other value,
                    ' including Nothing, stores False.
                    dt.Rows.Add(a.glaccountno, a.title, a.status = "active", ToDate(a.whenmodified))
                Next
                Return dt
            End Function)
    End Function

    Public Function SyncTaxes() As Boolean
        Return SyncFromIntacct("TaxID", "tbTaxID", "GUIDTaxID", "TaxID", "",
            Function(StartDate)
                Dim dt = NewListTable("TaxID", "Description", "TaxRate:Decimal", "Active:Boolean")
                For Each t In GetIntacctList(Of Response.taxdetail)("taxdetail", StartDate)
                    ' Val reads the leading numeric part of the rate text and returns 0 when there
                    ' is none, so a blank or non-numeric value stores a rate of 0.
                    dt.Rows.Add(t.detailid, t.description, CDec(Val(t.value)), t.status = "active")
                Next
                Return dt
            End Function)
    End Function

    Public Function SyncEmployees() As Boolean
        Return SyncFromIntacct("Employee", "tbEmployee", "GUIDEmployee", "EmployeeID", "TimeModified",
            Function(StartDate)
                Dim dt = NewListTable("EmployeeID", "Title", "Active:Boolean", "TimeModified:DateTime")
                For Each e In GetIntacctList(Of Response.employee)("employee", StartDate)
                    dt.Rows.Add(e.employeeid, e.title, e.status = "active", ToDate(e.whenmodified))
                Next
                Return dt
            End Function)
    End Function

    Public Function SyncCustomers_Full() As Boolean
        Return SyncFromIntacct("Customer", "tbCustomer", "GUIDCustomer", "CustId", "UpdatedDate",
            Function(StartDate)
                ' The customer table keeps its active flag in Status and its change time in
                ' UpdatedDate. These names match the key and time columns passed to
                ' SyncFromIntacct.
                Dim dt = NewListTable("CustId", "CompanyName", "Status:Boolean", "UpdatedDate:DateTime")
                For Each c In GetIntacctList(Of Response.customer)("customer", StartDate)
                    dt.Rows.Add(c.customerid, c.name, c.status = "active", ToDate(c.whenmodified))
                Next
                Return dt
            End Function)
    End Function

    Public Function SyncVendorTypes_Full() As Boolean
        Return SyncFromIntacct("VendorType", "tbVendorType", "GUIDVendorType", "Name", "",
            Function(StartDate)
                Dim dt = NewListTable("Name")
                ' Vendor types are taken from the whole vendor list and StartDate is ignored, so
                ' every run sees every type. Blank types are skipped and repeated types are
                ' collapsed by Distinct.
                For Each t In (From v In GetIntacctList(Of Response.vendor)("vendor", SqlTypes.SqlDateTime.MinValue.Value) Where v.vendtype <> "" Select v.vendtype).Distinct
                    dt.Rows.Add(t)
                Next
                Return dt
            End Function)
    End Function

    Public Function SyncVendors_Full() As Boolean
        Return SyncFromIntacct("Vendor", "tbVendor", "GUIDVendor", "VendorID", "TimeModified",
            Function(StartDate)
                Dim dt = NewListTable("VendorID", "Name", "Active:Boolean", "TimeModified:DateTime")
                For Each v In GetIntacctList(Of Response.vendor)("vendor", StartDate)
                    dt.Rows.Add(v.vendorid, v.name, v.status = "active", ToDate(v.whenmodified))
                Next
                Return dt
            End Function)
    End Function
#End Region

    ''' <summary>Sends the invoices and bills logged locally since the last sync, one log row at a time.</summary>
    Public Function SyncInvoices() As Boolean
        Using updater As New IntacctSyncProgressUpdater(m_Session.User, "Invoice")
            updater.Start(-1)
            ' Invoices are processed before bills, each kind in log order, and both share the
            ' single "Invoice" sync time recorded at the end.
            For Each Kind In {SyncObjectTypes.sotInvoice, SyncObjectTypes.sotPOInvoice}
                ' Only insert and delete rows are read here. Update rows of these types are not
                ' picked up by this loop.
                Dim Log As DataTable = GetACCTEventLog(updater.CutoffDate, Kind, EventLogOperationFlags.elofInsert Or EventLogOperationFlags.elofDelete)
                For Each Row As DataRow In Log.Rows
                    ' Operation is the character code of the log letter, so 'I' becomes 73 before
                    ' the cast to EventLogOperation. A NULL IntacctKey becomes "", and FromOther
                    ' False marks the record as owned locally.
                    Dim Info As New SyncFunctionInfo With {.RecordNo = CInt(Row("RecordNo")), .Operation = CType(Asc(CStr(Row("Operation"))), EventLogOperation),
                        .ACCTKey = Row.Field(Of Guid?)("ACCTKey"), .IntacctKey = If(IsDBNull(Row("IntacctKey")), "", CStr(Row("IntacctKey"))),
                        .OwnedByACCT = Not Row.Field(Of Boolean)("FromOther"), .LogSourceIsACCT = True, .Timestamp = Row.Field(Of Date)("TimeCreated")}
                    If Kind = SyncObjectTypes.sotInvoice Then SyncOneInvoiceEntry(Info) Else SyncOneBillEntry(Info)
                Next
            Next
        End Using
        UpdateSyncTime("Invoice")
        Return True
    End Function

    ''' <summary>
    ''' Sends a local customer to Intacct (just-in-time sync on save) and returns the customer ID it has
    ''' there, written back to the customer, or "" with ErrorMessage set when Intacct refuses it. With
    ''' the company option Intacct/UseIntacctCustIDs a new customer goes without its placeholder ID and
    ''' Intacct numbers it.
    ''' </summary>
    Public Function SyncOneCustomerEntry(Operation As EventLogOperation, GUIDCustomer As Guid, IntacctKey As String, FromACCT As Boolean) As String
        ' The message is cleared first, so a "" return with an empty ErrorMessage means the
        ' customer was not found locally, while a refusal from Intacct sets it.
        m_ErrorMessage = ""
        Dim cmd As New SqlCommand("SELECT CustId,CompanyName,Status FROM tbCustomer WHERE GUIDCustomer=@GUIDCustomer", m_cn, Transaction)
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        If dt.Rows.Count = 0 Then Return ""
        Dim Row = dt.Rows(0)
        Dim req As IntacctRequest = GetIntacctRequest(True)
        ' For an insert with UseIntacctCustIDs on, the ID is sent as "" so Intacct assigns one.
        ' Updates always send the stored CustId.
        Dim CustId = If(Operation = EventLogOperation.eloInsert AndAlso m_Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs"), "", Row.Field(Of String)("CustId"))
        req.AppendCustomerQuery(If(Operation = EventLogOperation.eloInsert, "create_customer", "update_customer"), CustId,
            Row.Field(Of String)("CompanyName"), If(Row.Field(Of Boolean?)("Status") = False, "inactive", "active"))
        Dim result As Response.result = req.Submit(False)
        If result.status <> "success" Then
            ' Only the first error message in the result is turned into text.
            m_ErrorMessage = IntacctException.GetIntacctErrorText(result.errormessage(0))
            Return ""
        End If
        ' A non-empty string returned as the result item becomes the customer ID. Otherwise the
        ' stored CustId is kept and written back unchanged.
        CustId = If(TypeOf result.Item Is String AndAlso CStr(result.Item) <> "", CStr(result.Item), Row.Field(Of String)("CustId"))
        cmd = New SqlCommand("UPDATE tbCustomer SET CustId=@CustId WHERE GUIDCustomer=@GUIDCustomer", m_cn, Transaction)
        cmd.Parameters.Add("@CustId", SqlDbType.VarChar, 41).Value = CustId
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
        cmd.ExecuteNonQuery()
        Return CustId
    End Function

End Class
End Namespace
