' Pulls reference data from Intacct into local SQL Server tables and runs the full sync and
' first-time copy jobs. The constructors collect credentials, log settings and default tax codes.
' Each Intacct call builds a new IntacctRequest from those fields, so changing a credential
' property only affects later requests. DoSync and DoCopy run their steps in a fixed order through
' RunLogException, which logs and collects each failure so later steps still run, then throws one
' summary exception. The AR and AP term syncs turn Intacct records changed since the cutoff into a
' DataTable, merge them with SyncDT into locally loaded rows, and save through a SqlDataAdapter.
' SyncOneARTermEntry applies one logged change directly.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Text
Imports System.IO
Imports ACCTivateApp.Common
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports Avalara.AvaTax.Adapter.TaxService
Imports System.Linq
Imports ACCTivateApp.ACCTivate.IntacctXML


#Const LogPipelinedXML = False

Namespace ACCTivateApp.ACCTivate


    Partial Public Class Intacct
        Implements ACCTivateApp.ACCTivateAppInterfaces.IIntacct

        ''' <summary>
        ''' Backs the ErrorMessage property.
        ''' </summary>
        Private m_ErrorMessage As String
        ''' <summary>
        ''' Passed to every IntacctRequest. The session constructor sets it to the log directory
        ''' only when the Intacct.LogXML option is on, and to an empty string otherwise.
        ''' </summary>
        Private m_LogPath As String
        ''' <summary>
        ''' Filled by the session constructor, first from the Inventory tax-code options and
        ''' otherwise from the first matching TaxCode row. When neither yields a value they stay
        ''' Guid.Empty.
        ''' </summary>
        Private m_DefaultTaxableTaxCode, m_DefaultNonTaxableTaxCode As Guid
        Private m_ProductTypeDict As New Dictionary(Of String, String)
        Private m_SeenUOMs As HashSet(Of String)
        Private m_objPaymentList As List(Of Response.arpayment)

        ' SDK and other objects needed to make SDK calls
        Public Sub New()
            ' Test harness uses Intacct object only for reading & writing Intacct records
        End Sub

        ''' <summary>
        ''' Credentials-only setup. It does not assign m_Session or m_cn, so members that read the
        ''' session or database need one of the Session constructors.
        ''' </summary>
        Public Sub New(ByVal UserID As String, ByVal Password As String, ByVal CompanyID As String, ByVal EntityID As String, ByVal AppConfiguration As ApplicationConfiguration)
            m_UserID = UserID
            m_Password = Password
            m_CompanyID = CompanyID
            m_EntityID = EntityID
            m_LogHeader = AppConfiguration
            ' Empty log path, the same value the session constructor uses when XML logging is off.
            m_LogPath = ""
        End Sub

        ''' <summary>
        ''' Stores the credentials and session, takes the ADO.NET connection that SyncOneARTermEntry
        ''' later uses, then resolves the log path and the two default tax codes.
        ''' </summary>
        Public Sub New(ByVal UserID As String, ByVal Password As String, ByVal CompanyID As String, ByVal EntityID As String, ByVal Session As Session)
            Dim sTaxCodeID As String
            m_UserID = UserID
            m_Password = Password
            m_CompanyID = CompanyID
            m_EntityID = EntityID
            m_Session = Session
            m_LogHeader = Session.User
            m_Session.SetSQLContext(New Byte() {83, 121, 110, 99})
            m_cn = m_Session.Connections.ConnectionADODotNet
            ' Set log path to the log directory when the company option Intacct.LogXML is on.
            If m_Session.Company.GetOptionBool("Intacct", "LogXML") Then
                m_LogPath = m_LogHeader.LogHeader.LogDirectory
            Else
                m_LogPath = ""
            End If
            sTaxCodeID = m_Session.Company.GetOptionStr("Inventory", "DefaultTaxableTaxCode")
            ' TryParse fails on an empty or malformed option value. In that case the first TaxCode
            ' row marked Taxable=1 supplies the default.
            If Not Guid.TryParse(sTaxCodeID, m_DefaultTaxableTaxCode) Then
                Dim arTaxables() As DataRow = m_Session.Company.TaxCode.Select("Taxable=1")
                If arTaxables.Length > 0 Then
                    m_DefaultTaxableTaxCode = arTaxables(0)("GUIDTaxCode")
                End If
            End If
            sTaxCodeID = m_Session.Company.GetOptionStr("Inventory", "DefaultNonTaxableTaxCode")
            ' Same fallback as the taxable code, but it takes the first row with Taxable=0.
            If Not Guid.TryParse(sTaxCodeID, m_DefaultNonTaxableTaxCode) Then
                Dim arNonTaxables() As DataRow = m_Session.Company.TaxCode.Select("Taxable=0")
                If arNonTaxables.Length > 0 Then
                    m_DefaultNonTaxableTaxCode = arNonTaxables(0)("GUIDTaxCode")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Chains to the session constructor with empty credentials first, so the log path and tax
        ''' defaults are set up. It then overwrites the credentials from the company's Intacct
        ''' options. That works because credentials are only read when GetIntacctRequest runs.
        ''' </summary>
        Public Sub New(ByVal Session As Session)
            Me.New("", "", "", "", Session)
            m_CompanyID = Session.Company.GetOptionStr("Intacct", "Company")
            m_UserID = Session.Company.GetOptionStr("Intacct", "User")
            ' The stored option holds an encrypted password, and it is decrypted before being kept
            ' in m_Password.
            m_Password = DecryptPassword(Session.Company.GetOptionStr("Intacct", "Password"), "<PASSWORD_ENCRYPTION_KEY>")
            m_EntityID = Session.Company.GetOptionStr("Intacct", "EntityID")

        End Sub

        ''' <summary>
        ''' Uses API version "2.1" by default. Every call in this file passes Unique=False.
        ''' </summary>
        Private Function GetIntacctRequest(ByVal Unique As Boolean) As IntacctRequest
            Return GetIntacctRequest("2.1", Unique)
        End Function

        Private Function GetIntacctRequest(ByVal APIVersion As String, ByVal Unique As Boolean) As IntacctRequest
            ' A new request is built on each call and captures the current credential and log
            ' fields at that moment.
            Return New IntacctRequest(m_UserID, m_Password, m_CompanyID, m_EntityID, APIVersion, Unique, m_LogPath, m_LogHeader)
        End Function

        ''' <summary>
        ''' The session's current ADO.NET transaction. SyncOneARTermEntry attaches it to its
        ''' command, because a SqlCommand on a connection with a pending local transaction must name
        ''' that transaction.
        ''' </summary>
        Private ReadOnly Property Transaction As SqlTransaction
            Get
                Return m_Session.Connections.TransactionADODotNet
            End Get
        End Property

        Property UserID As String Implements IIntacct.UserID
            Get
                Return m_UserID
            End Get
            Set(value As String)
                m_UserID = value
            End Set
        End Property

        Property Password As String Implements IIntacct.Password
            Get
                Return m_Password
            End Get
            Set(value As String)
                m_Password = value
            End Set
        End Property

        Property CompanyID As String Implements IIntacct.CompanyID
            Get
                Return m_CompanyID
            End Get
            Set(value As String)
                m_CompanyID = value
            End Set
        End Property

        Property EntityID As String Implements IIntacct.EntityID
            Get
                Return m_EntityID
            End Get
            Set(value As String)
                m_EntityID = value
            End Set
        End Property

        ReadOnly Property [Exception] As Exception Implements IIntacct.Exception
            Get
                Return m_LastException
            End Get
        End Property

        ReadOnly Property ErrorMessage As String Implements IIntacct.ErrorMessage
            Get
                Return m_ErrorMessage
            End Get
        End Property

        ' Performs a full sync with Intacct, pulling down everything.
        ' The function will return True if there are warnings.
        ' Exceptions from each step are logged and collected; if any occurred, a summary exception is thrown.
        Public Function DoSync() As Boolean Implements IIntacct.DoSync
            ' Collects failures from every step. Each step is run with RethrowException=False, so
            ' one failing step does not stop the ones after it.
            Dim ExceptionList As New List(Of Exception)


            ' Reset here so the return value only reflects warnings raised during this run.
            m_bHaveWarnings = False

            ' first pass items nothing depends on
            RunLogException(AddressOf CopyCompanyPrefs, False, ExceptionList) ' not in perform ever
            RunLogException(AddressOf SyncClosingDate, False, ExceptionList)
            RunLogException(Sub() SyncARTerms(), False, ExceptionList)
            RunLogException(Sub() SyncAPTerms(), False, ExceptionList)
            RunLogException(Sub() SyncGLAccounts(), False, ExceptionList)
            RunLogException(Sub() SyncClasses_Full(), False, ExceptionList)
            RunLogException(Sub() SyncDepartments_Full(), False, ExceptionList)
            RunLogException(Sub() SyncLocations_Full(), False, ExceptionList)
            RunLogException(Sub() SyncProjects_Full(), False, ExceptionList)
            RunLogException(Sub() SyncTaxes(), False, ExceptionList) ' must come after locations so nexus is set per location
            RunLogException(Sub() SyncEmployees(), False, ExceptionList) ' must come after locations so default departments for employees can be set
            ' second pass items that depend on above
            RunLogException(Sub() SyncCustomers_Full(), False, ExceptionList)
            RunLogException(Sub() SyncInvoices(), False, ExceptionList)
            RunLogException(Sub() SyncVendorTypes_Full(), False, ExceptionList)
            RunLogException(Sub() SyncVendors_Full(), False, ExceptionList)
            RunLogException(Sub() SyncPayments_Full(), False, ExceptionList) ' must be after customers, vendors, invoices, credits, bills

            'Copy Journal Entries over
            RunLogException(Sub() SyncJournals(), False, ExceptionList)

            ' now build summary exception
            Dim ExceptionString As New StringBuilder
            ' Each message is trimmed and put on its own line. For example, two failed steps give
            ' a two-line summary whose inner exception is the first failure.
            For Each objException In ExceptionList
                ExceptionString.AppendLine(objException.Message.Trim)
            Next
            ' The summary is thrown only when at least one step failed. In that case the warning
            ' flag is never returned.
            If ExceptionString.Length > 0 Then
                m_LastException = ExceptionList(0)
                Throw New ACCTivateException("Exception(s) occurred during synchronization with Intacct: " & ExceptionString.ToString, m_LastException)
            End If
            Return m_bHaveWarnings
        End Function

        ' for initial config migration
        Public Function DoCopy() As Boolean Implements IIntacct.DoCopy
            ' Same collect-and-continue pattern as DoSync. This run also copies company info and
            ' items, uses CopyAllIntacctInvoices instead of SyncInvoices, and has no journal step.
            Dim ExceptionList As New List(Of Exception)

            ' Reset so the result covers only this copy run.
            m_bHaveWarnings = False

            ' Copy the company info
            RunLogException(AddressOf CopyCompanyInfo, False, ExceptionList)

            ' copy reference data
            RunLogException(AddressOf CopyCompanyPrefs, False, ExceptionList)
            RunLogException(AddressOf SyncClosingDate, False, ExceptionList)
            RunLogException(Sub() SyncARTerms(), False, ExceptionList)
            RunLogException(Sub() SyncAPTerms(), False, ExceptionList)
            RunLogException(Sub() SyncGLAccounts(), False, ExceptionList)
            RunLogException(Sub() SyncClasses_Full(), False, ExceptionList)
            RunLogException(Sub() SyncDepartments_Full(), False, ExceptionList)
            RunLogException(Sub() SyncLocations_Full(), False, ExceptionList)
            RunLogException(Sub() SyncProjects_Full(), False, ExceptionList)
            RunLogException(Sub() SyncTaxes(), False, ExceptionList)
            RunLogException(Sub() SyncEmployees(), False, ExceptionList)
            ' second pass items that depend on above
            RunLogException(Sub() SyncCustomers_Full(), False, ExceptionList)

            ' Copy the items
            RunLogException(AddressOf CopyItems, False, ExceptionList)

            ' now transactions
            RunLogException(AddressOf CopyAllIntacctInvoices, False, ExceptionList)
            ' third pass items that depend on everything else
            RunLogException(Sub() SyncVendorTypes_Full(), False, ExceptionList)
            ' Runs after customers and invoices, matching DoSync where payments must follow
            ' customers, vendors and invoices.
            RunLogException(Sub() SyncVendors_Full(), False, ExceptionList)
            RunLogException(Sub() SyncPayments_Full(), False, ExceptionList)

            ' now build summary exception
            Dim ExceptionString As New StringBuilder
            ' Unlike DoSync, messages are appended without trimming.
            For Each objException In ExceptionList
                ExceptionString.AppendLine(objException.Message)
            Next
            ' Any collected failure turns into one exception, with the first failure as both
            ' m_LastException and the inner exception.
            If ExceptionString.Length > 0 Then
                m_LastException = ExceptionList(0)
                Throw New ACCTivateException("Exception(s) occurred during synchronization with Intacct: " & ExceptionString.ToString, m_LastException)
            End If
            Return m_bHaveWarnings
        End Function

        ''' <summary>
        ''' Runs one sync step. Every caught exception becomes m_LastException, is added to
        ''' ExceptionList and is logged with its full ToString text including the stack.
        ''' </summary>
        Private Sub RunLogException(ByVal Routine As SyncDelegate, ByVal RethrowException As Boolean, ByVal ExceptionList As List(Of Exception))
            Try
                Routine()
            Catch ex As IntacctException
                m_LastException = ex
                ExceptionList.Add(ex)
                ErrorLog.MsgLog(m_LogHeader, ex.ToString)
            Catch ex As Exception
                m_LastException = ex
                ExceptionList.Add(ex)
                ErrorLog.MsgLog(m_LogHeader, ex.ToString)
                ' Only non-Intacct exceptions can escape, and only when the caller asks. Throw
                ' without an argument keeps the original stack trace.
                If RethrowException Then
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Returns Intacct company preferences for one application as a case-insensitive
        ''' name-to-value map. If the response carries no data, the map is empty.
        ''' </summary>
        Private Function GetCompanyPrefsDict(ByVal Application As String) As Dictionary(Of String, String)
            Const FUNCNAME As String = "GetCompanyPrefsDict"

            Dim dict As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            Dim IntacctRequest As IntacctRequest = GetIntacctRequest(False)
            Dim result As Response.result
            Dim CompanyPrefs As List(Of Response.companypref)

            IntacctRequest.AppendCompanyPrefsQuery(Application)
            result = IntacctRequest.Submit(True)
            If result.data Is Nothing Then
                Return dict
            End If

            ' Declaring the range variable's type makes the query cast every item, so an item of
            ' another type raises InvalidCastException.
            CompanyPrefs = (From companypref As Response.companypref In result.data.Items Select companypref).ToList
            For Each CompanyPref In CompanyPrefs
                ' Add throws if two preferences share a name. Because of the case-insensitive
                ' comparer, names differing only in case count as the same.
                dict.Add(CompanyPref.preference, CompanyPref.prefvalue)
            Next

            Return dict
        End Function
        ''' <summary>
        ''' Maps the AR preference RCUSTSEQUENCE to the local UseIntacctCustIDs option: an empty
        ''' value stores "0" and any other value stores "1". If the preference is missing, the local
        ''' option is left unchanged.
        ''' </summary>
        Public Sub CopyCompanyPrefs()

            Dim dict As Dictionary(Of String, String)
            dict = GetCompanyPrefsDict("AR")
            If dict.ContainsKey("RCUSTSEQUENCE") Then
                m_Session.Company.SetOption("Intacct", "UseIntacctCustIDs", If(dict("RCUSTSEQUENCE") = "", "0", "1"))
            End If
        End Sub

        ''' <summary>
        ''' Brings AR terms from Intacct into tbTermsCode. Only Intacct terms changed since the
        ''' updater's cutoff are compared, against local rows updated since the cutoff or never
        ''' stamped. The sync time is recorded only after both Using blocks finish. The function
        ''' always returns True when it completes.
        ''' </summary>
        Public Function SyncARTerms() As Boolean Implements IIntacct.SyncARTerms
#Region "InitializeTerms"
            Using updater As New IntacctSyncProgressUpdater(m_Session.User, "Terms")
                updater.Start(-1)
                Dim UpdateFrom As DateTime = updater.CutoffDate
                Dim dtTerms As DataTable = GetARTermListDT(UpdateFrom)
                Dim dtRTerms As New DataTable

                'Begin SyncDT
                Using SDT As New SyncDT(m_Session)
                    With SDT
                        Dim cn As SqlConnection = .Connection
                        ' Rows with a NULL UpdatedDate are included so records that were never
                        ' stamped still take part in the merge.
                        Dim cmd As New SqlCommand("SELECT GUIDTerms,TermsCode,Description,DueDays,TypeOfDueDays,DiscountDays,DiscountPct,Status,CreatedDate,UpdatedDate FROM tbTermsCode WHERE UpdatedDate>=@StartDate OR UpdatedDate IS NULL", cn)
                        cmd.Parameters.Add("@StartDate", SqlDbType.DateTime)
                        cmd.Parameters("@StartDate").Value = UpdateFrom
                        Dim da As New SqlDataAdapter(cmd)
                        Dim cb As New SqlCommandBuilder(da)
                        ' FillSchema loads the table's key information, which the
                        ' SqlCommandBuilder needs to generate update, insert and delete commands
                        ' for da.Update.
                        da.FillSchema(dtRTerms, SchemaType.Source)
                        da.Fill(dtRTerms)
                        ' Merges the Intacct rows into dtRTerms in the FromOther direction.
                        ' dtTerms has no GUIDTerms column, so TermsCode is the column both tables
                        ' share.
                        .SyncTable(Of String)(dtRTerms, dtTerms, "Terms", "tbTermsCode", "GUIDTerms", "TermsCode", "", "UpdatedDate", SyncDT.SyncDirection.FromOther, True, "", SyncDT.SyncOptions.None, Nothing, Nothing)
                        ' Saves whatever row changes the merge made to dtRTerms back to
                        ' tbTermsCode, using the builder-generated commands.
                        da.Update(dtRTerms)
                    End With
                End Using
            End Using
            UpdateSyncTime("Terms")
            Return True
#End Region

        End Function

        ''' <summary>
        ''' Queries Intacct for AR terms changed since StartDate. It returns an empty list when the
        ''' response has no data.
        ''' </summary>
        Public Function GetARTermList(ByVal StartDate As DateTime) As List(Of Response.arterm)
            Dim IntacctRequest As IntacctRequest = GetIntacctRequest(False)
            IntacctRequest.AppendARTermListQuery(StartDate)
            Dim result As Response.result = IntacctRequest.Submit(True)

            If result.data Is Nothing Then
                Return New List(Of Response.arterm)
            End If

            Return (From arterm As Response.arterm In GetResultData(result).Items Select arterm).ToList
        End Function

        ''' <summary>
        ''' Reshapes AR terms into columns that match tbTermsCode, minus GUIDTerms, so SyncTable can
        ''' compare the two tables row by row.
        ''' </summary>
        Public Function GetARTermListDT(ByVal StartDate As DateTime) As DataTable
            Dim arTerms As List(Of Response.arterm) = GetARTermList(StartDate)

            Dim tbl As New DataTable
            With tbl.Columns
                .Add("TermsCode", GetType(String))
                .Add("Description", GetType(String))
                .Add("DueDays", GetType(Integer))
                .Add("TypeOfDueDays", GetType(Integer))
                .Add("DiscountDays", GetType(Integer))
                .Add("DiscountPct", GetType(Decimal))
                .Add("Status", GetType(Boolean))
                .Add("UpdatedDate", GetType(DateTime))
                .Add("CreatedDate", GetType(DateTime))
            End With
            For Each arterm As Response.arterm In arTerms
                Dim row As DataRow = tbl.NewRow
                With arterm
                    row("TermsCode") = .name
                    row("Description") = .description
                    ' Val reads the leading number of the text, so "30" gives 30 and an empty
                    ' string gives 0.
                    row("DueDays") = CInt(Val(.due.Items(0)))
                    ' A due type that is neither daysforward nor dayofmonth leaves TypeOfDueDays
                    ' as DBNull.
                    Select Case .due.ItemsElementName(0)
                        Case Response.ItemsChoiceType.daysforward
                            row("TypeOfDueDays") = Terms.ENTermsType.ttNumberOfDays
                        Case Response.ItemsChoiceType.dayofmonth
                            row("TypeOfDueDays") = Terms.ENTermsType.ttNextDate
                    End Select
                    ' With an empty first discount item, both discount columns stay DBNull.
                    If .discount.Items(0) <> "" Then
                        row("DiscountDays") = CInt(Val(.discount.Items(0)))
                        ' The percent is kept only for a percent-amount discount, for example
                        ' "2.5" gives 2.5. Any other discount kind stores 0.
                        If .discount.ItemElementName = Response.ItemChoiceType.percentamount Then
                            row("DiscountPct") = Val(.discount.Item)
                        Else
                            row("DiscountPct") = 0
                        End If
                    End If
                    row("Status") = (.status = "active")
                    row("CreatedDate") = ToDate(.whencreated)
                    row("UpdatedDate") = ToDate(.whenmodified)
                    ' When the modified timestamp converts to DBNull, the created date is used
                    ' instead, so the row still has a value to compare.
                    If IsDBNull(row("UpdatedDate")) Then
                        row("UpdatedDate") = row("CreatedDate")
                    End If
                End With
                tbl.Rows.Add(row)
            Next
            Return tbl
        End Function

        ''' <summary>
        ''' Applies one logged AR-term change from Intacct to tbTermsCode. Inserts and updates fetch
        ''' the term by its Intacct key and upsert it by TermsCode; any other operation deletes by
        ''' TermsCode. The record is marked synced only after the statement runs.
        ''' </summary>
        Private Sub SyncOneARTermEntry(ByVal RecordNo As Integer, ByVal Operation As EventLogOperation, ByVal ACCTKey As Guid?, ByVal IntacctKey As String, ByVal FromACCT As Boolean, ByVal Timestamp As DateTime, ByVal ACCTLog As Boolean)
            Const FUNCNAME As String = "SyncOneARTermEntry"

            Dim IntacctRequest As IntacctRequest = GetIntacctRequest(False)

            Debug.Assert(Not FromACCT, "AR Terms should only sync from Intacct to Acctivate")
            ' AR terms only flow from Intacct into the local table, so a change originating
            ' locally is dropped without being marked synced.
            If FromACCT Then
                Return ' do not push
            End If

            Dim result As Response.result
            Dim Term As Response.arterm = Nothing

            If Operation = EventLogOperation.eloInsert OrElse Operation = EventLogOperation.eloUpdate Then
                IntacctRequest.AppendARTermQuery(IntacctKey)
                result = IntacctRequest.Submit(True)

                ' If the term is no longer found in Intacct, the method returns before
                ' MarkAsSynced and the record is not marked.
                If GetResultData(result) Is Nothing Then
                    Debug.WriteLine(String.Format("No Intacct AR term found for {0}", IntacctKey))
                    Return
                End If

                ' First throws InvalidOperationException if the data element holds no items.
                Term = (From arterm As Response.arterm In GetResultData(result).Items Select arterm).First
            End If

            Dim cmd As New SqlCommand

            If Operation = EventLogOperation.eloInsert OrElse Operation = EventLogOperation.eloUpdate Then
                ' An update keyed on TermsCode, followed by an insert with a fresh NEWID() key
                ' when no row matched, so one statement handles both insert and update operations.
                cmd = New SqlCommand("UPDATE tbTermsCode SET Description=@Description,DueDays=@DueDays,TypeOfDueDays=@TypeOfDueDays,DiscountDays=@DiscountDays,DiscountPct=@DiscountPct,Status=@Status WHERE TermsCode=@TermsCode " &
                    "IF @@ROWCOUNT=0 INSERT INTO tbTermsCode (GUIDTerms,TermsCode,Description,DueDays,TypeOfDueDays,DiscountDays,DiscountPct,Status) " &
                    "VALUES(NEWID(),@TermsCode,@Description,@DueDays,@TypeOfDueDays,@DiscountDays,@DiscountPct,@Status)")
                cmd.Parameters.Add("@TermsCode", SqlDbType.Char, 100)
                cmd.Parameters.Add("@Description", SqlDbType.Char, 200)
                cmd.Parameters.Add("@DueDays", SqlDbType.Int)
                cmd.Parameters.Add("@TypeOfDueDays", SqlDbType.Int)
                cmd.Parameters.Add("@DiscountDays", SqlDbType.Int)
                cmd.Parameters.Add("@DiscountPct", SqlDbType.Decimal)
                cmd.Parameters.Add("@Status", SqlDbType.Bit)
                cmd.Parameters("@TermsCode").Value = IntacctKey
                ' CObj gives both branches of If a common Object type, so a missing description is
                ' stored as NULL.
                cmd.Parameters("@Description").Value = If(IsNothing(Term.description), DBNull.Value, CObj(Term.description))
                Select Case Term.due.ItemsElementName(0)
                    Case Response.ItemsChoiceType.daysforward
                        cmd.Parameters("@DueDays").Value = CInt(Val(Term.due.Items(0)))
                        cmd.Parameters("@TypeOfDueDays").Value = Terms.ENTermsType.ttNumberOfDays
                    Case Response.ItemsChoiceType.dayofmonth
                        cmd.Parameters("@DueDays").Value = CInt(Val(Term.due.Items(0)))
                        cmd.Parameters("@TypeOfDueDays").Value = Terms.ENTermsType.ttNextDate
                End Select
                ' The discount defaults to NULL. Only a non-empty daysforward discount overwrites
                ' it, and the percent is taken from the percent amount item, else 0.
                cmd.Parameters("@DiscountDays").Value = DBNull.Value
                cmd.Parameters("@DiscountPct").Value = DBNull.Value
                Select Case Term.discount.ItemsElementName(0)
                    Case Response.ItemsChoiceType1.daysforward
                        If Term.discount.Items(0) <> "" Then
                            cmd.Parameters("@DiscountDays").Value = CInt(Val(Term.discount.Items(0)))
                            cmd.Parameters("@DiscountPct").Value = If(Term.discount.ItemElementName = Response.ItemChoiceType.percentamount, Val(Term.discount.Item), 0)
                        End If
                End Select
                ' Only a status of exactly "active" maps to True.
                cmd.Parameters("@Status").Value = CBool(If(Term.status = "active", True, False))
            Else
                cmd = New SqlCommand("DELETE FROM tbTermsCode WHERE TermsCode=@TermsCode")
                cmd.Parameters.Add("@TermsCode", SqlDbType.Char, 100)
                cmd.Parameters("@TermsCode").Value = IntacctKey
            End If

            ' The command runs on the session connection and inside its current transaction, so it
            ' commits or rolls back together with the rest of the session's work.
            With cmd
                .Connection = m_cn
                .Transaction = Me.Transaction
                .ExecuteNonQuery()
            End With
            MarkAsSynced(RecordNo, ACCTLog)
        End Sub

        ''' <summary>
        ''' AP-side equivalent of SyncARTerms. It merges Intacct AP terms into tbAPTermsCode under
        ''' the "APTerms" sync name and always returns True once complete.
        ''' </summary>
        Public Function SyncAPTerms() As Boolean Implements IIntacct.SyncAPTerms
#Region "InitializeTerms"
            Using updater As New IntacctSyncProgressUpdater(m_Session.User, "APTerms")
                updater.Start(-1)
                Dim UpdateFrom As DateTime = updater.CutoffDate
                Dim dtTerms As DataTable = GetAPTermListDT(UpdateFrom)
                Dim dtRTerms As New DataTable

                'Begin SyncDT
                Using SDT As New SyncDT(m_Session)
                    With SDT
                        Dim cn As SqlConnection = .Connection
                        ' As with AR terms, rows never stamped with UpdatedDate are loaded
                        ' alongside those changed since the cutoff.
                        Dim cmd As New SqlCommand("SELECT GUIDTerms,TermsCode,Description,DueDays,TypeOfDueDays,DiscountDays,DiscountPct,Status,CreatedDate,UpdatedDate FROM tbAPTermsCode WHERE UpdatedDate>=@StartDate OR UpdatedDate IS NULL", cn)
                        cmd.Parameters.Add("@StartDate", SqlDbType.DateTime)
                        cmd.Parameters("@StartDate").Value = UpdateFrom
                        Dim da As New SqlDataAdapter(cmd)
                        Dim cb As New SqlCommandBuilder(da)
                        da.FillSchema(dtRTerms, SchemaType.Source)
                        da.Fill(dtRTerms)
                        ' GUIDTerms exists only locally, so TermsCode is the column shared with
                        ' the Intacct-built table.
                        .SyncTable(Of String)(dtRTerms, dtTerms, "APTerms", "tbAPTermsCode", "GUIDTerms", "TermsCode", "", "UpdatedDate", SyncDT.SyncDirection.FromOther, True, "", SyncDT.SyncOptions.None, Nothing, Nothing)
                        da.Update(dtRTerms)
                    End With
                End Using
            End Using
            UpdateSyncTime("APTerms")
            Return True
#End Region

        End Function

        ''' <summary>
        ''' Queries Intacct for AP terms changed since StartDate. It returns an empty list when the
        ''' response carries no data.
        ''' </summary>
        Public Function GetAPTermList(ByVal StartDate As DateTime) As List(Of Response.apterm)
            Dim IntacctRequest As IntacctRequest = GetIntacctRequest(False)
            IntacctRequest.AppendAPTermListQuery(StartDate)
            Dim result As Response.result = IntacctRequest.Submit(True)

            If result.data Is Nothing Then
                Return New List(Of Response.apterm)
            End If

            Return (From apterm As Response.apterm In GetResultData(result).Items Select apterm).ToList
        End Function

        ''' <summary>
        ''' Builds the same column layout as GetARTermListDT from AP terms, so SyncAPTerms can hand
        ''' it to SyncTable unchanged.
        ''' </summary>
        Public Function GetAPTermListDT(ByVal StartDate As DateTime) As DataTable
            Dim apTerms As List(Of Response.apterm) = GetAPTermList(StartDate)

            Dim tbl As New DataTable
            With tbl.Columns
                .Add("TermsCode", GetType(String))
                .Add("Description", GetType(String))
                .Add("DueDays", GetType(Integer))
                .Add("TypeOfDueDays", GetType(Integer))
                .Add("DiscountDays", GetType(Integer))
                .Add("DiscountPct", GetType(Decimal))
                .Add("Status", GetType(Boolean))
                .Add("UpdatedDate", GetType(DateTime))
                .Add("CreatedDate", GetType(DateTime))
            End With
            For Each apterm As Response.apterm In apTerms
                Dim row As DataRow = tbl.NewRow
                With apterm
                    row("TermsCode") = .name
                    row("Description") = .description
                    ' Val takes the leading number, for example "15" gives 15 and empty text gives
                    ' 0.
                    row("DueDays") = CInt(Val(.due.Items(0)))
                    Select Case .due.ItemsElementName(0)
                        Case Response.ItemsChoiceType.daysforward
                            row("TypeOfDueDays") = Terms.ENTermsType.ttNumberOfDays
                        Case Response.ItemsChoiceType.dayofmonth
                            row("TypeOfDueDays") = Terms.ENTermsType.ttNextDate
                    End Select
                    ' An empty first discount item leaves DiscountDays and DiscountPct as DBNull.
                    If .discount.Items(0) <> "" Then
                        row("DiscountDays") = CInt(Val(.discount.Items(0)))
                        If .discount.ItemElementName = Response.ItemChoiceType.percentamount Then
                            row("DiscountPct") = Val(.discount.Item)
                        Else
                            row("DiscountPct") = 0
                        End If
                    End If
                    row("Status") = (.status = "active")
                    row("CreatedDate") = ToDate(.whencreated)
                    row("UpdatedDate") = ToDate(.whenmodified)
                    ' Falls back to the created date when the modified timestamp converts to
                    ' DBNull.
                    If IsDBNull(row("UpdatedDate")) Then
                        row("UpdatedDate") = row("CreatedDate")
                    End If
                End With
                tbl.Rows.Add(row)
            Next
            Return tbl
        End Function

    End Class
End Namespace
