' Synchronizes web store templates with the company database in up to three phases. It downloads
' orders, and optionally customers, through a connector object and converts the XML through XSLT
' and computed values into one envelope format. It then imports the result and finally uploads
' inventory, shipments, acknowledgments and status changes back to the store. The constructors fix
' the templates, per-template filters or preloaded recordset for a run; StartSync, StartValidation
' or StartGetSchema then set the phase flags and hand SyncProcess to Start. The phases share
' m_SyncState, so a later run on the same object can import what an earlier one downloaded, and
' SyncProcess stops after any phase that logged errors. At most one connector is open at a time in
' m_Connector; each step that opens one closes and clears it in a Finally block.
Option Explicit On

Imports System.Xml
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange
''' <summary>
''' Registered for COM with a fixed GUID and ProgId and no generated class interface, so COM clients
''' reach it only through IWebShoppingCartSync. The private Implements members further down adapt
''' the interface's IUser and ISession arguments onto the public Session-based overloads, opening
''' and disposing a session of their own where needed.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.Guid("78A55D22-354D-3160-9724-82B92677E970")> _
<System.Runtime.InteropServices.ProgId("ACCTivateApp.ACCTivate.WebShoppingCartSync")> _
Public Class WebShoppingCartSync
    Inherits BackgroundProcessReporter
    Implements IWebShoppingCartSync

    ' A list of templates. Templates are referenced by ID so they will pick up any user configuration changes.
    Private m_TemplateIDs As List(Of String)

    ' A collection of templates indexed by the Template ID that can be used to override templates loaded from the database.
    Private m_Templates As Dictionary(Of String, ShoppingCartTemplate)

    ' A list of order filters.
    Private m_Filters As List(Of FilterOperator)

    ' The recordset from which to import orders.
    Private m_Recordset As ADODB.Recordset

    ''' <summary>
    ''' Set only while ImportOrders or ImportCustomers is running and cleared in their Finally
    ''' blocks, so Cancel can stop a processor that is in the middle of its work.
    ''' </summary>
    Private m_ProcessOrdersFromXML As ProcessOrdersFromXML
    Private m_ProcessCustomersFromXML As ProcessCustomersFromXML

    ' The state of the connector class
    Private m_State As ConnectorState

    ' *** SHOPPING CART CONNECTOR CONFIGURATION *** 
    ' The instance of the connector class
    Private m_Connector As ShoppingCartConnector
    ''' <summary>
    ''' Phase switches set by the Start methods before each run: download from the store, read the
    ''' converted files into a TemplateState, run the import processors, and let those processors
    ''' write to the database rather than only validate.
    ''' </summary>
    Private m_DownloadData As Boolean
    Private m_ReadData As Boolean
    Private m_ProcessData As Boolean
    Private m_WriteToDb As Boolean
    ''' <summary>
    ''' Passed through to the order processors on every import call; the recordset constructor
    ''' forces it to True.
    ''' </summary>
    Private m_Reimport As Boolean
    ''' <summary>
    ''' When True and writing, SyncProcess wraps the whole import phase for all templates in one
    ''' database transaction, so a single error in any template leaves everything uncommitted. Only
    ''' the recordset constructor sets it, from IsVELVATRA(); the other constructors leave it False,
    ''' in which case the order processor receives the rollback-on-warnings flag and handles each
    ''' order itself.
    ''' </summary>
    Private m_OneGiantTransaction As Boolean
    ''' <summary>
    ''' Non-empty schema paths together with an order number or customer ID put DownloadTemplate
    ''' into schema mode: one sample record is fetched, passed through the store XSLT and copied to
    ''' these paths instead of running a normal download.
    ''' </summary>
    Private m_OrdersXmlSchemaFilepath As String
    Private m_CustomersXmlSchemaFilepath As String
    Private m_OrderNumber As String
    Private m_CustomerID As String
    ' *** END SHOPPING CART CONNECTOR CONFIGURATION *** 

    ' The current transaction level of the synchronization.
    Private m_SyncState As SyncState

    ' The timestamp used to name log files and other working files
    Private m_Timestamp As Date

    ' The directory where log files will be created.
    Private m_LogDirectory As String

    ''' <summary>
    ''' Passed into every ConnectorState this object creates, so all templates and phases of one run
    ''' share a single dictionary of compiled transforms.
    ''' </summary>
    Private m_Transforms As New Dictionary(Of String, System.Xml.Xsl.XslCompiledTransform)

    ''' <summary>
    ''' An object implementing IRecordsetUtilities. Implement this interface if the web shop needs precurement,
    ''' due to recordset sizes.
    ''' </summary>
    Private m_RecordsetUtilities As IRecordsetUtilities

    ' Constructor for partial sync, importing data downloaded from the web store into a template.
    <CLSCompliant(False)> _
    Public Sub New(ByVal User As User, ByVal TemplateID As String, ByVal OrdersRS As ADODB.Recordset, ByVal RollbackOnWarnings As Boolean)
        ' Builds a SyncState holding one preloaded TemplateState so that SyncProcess treats the
        ' run as a partial sync: StartSync turns downloading off because m_SyncState and
        ' m_Recordset are set, the import phase reads orders from m_Recordset because
        ' TemplateState.Orders stays Nothing, and the export phase is skipped because a recordset
        ' is present.
        MyBase.New(User, Nothing)

        ' Load the template.
        Dim Template As ShoppingCartTemplate
        ' The session is opened only to load the template and is disposed immediately; the loaded
        ' template object outlives it.
        Dim TemplateState As New TemplateState()
        Using Session As Session = User.OpenSession(15)
            Template = New ShoppingCartTemplate(Session, TemplateID)
        End Using
        TemplateState.Template = Template

        m_TemplateIDs = New List(Of String)
        m_TemplateIDs.Add(Template.TemplateID)
        m_Recordset = OrdersRS
        m_SyncState = New SyncState
        m_SyncState.TemplateStates.Add(TemplateState)
        m_Filters = Nothing
        m_RollbackOnWarnings = RollbackOnWarnings
        m_Reimport = True
        ' One transaction for the whole import unless IsVELVATRA() reports True.
        m_OneGiantTransaction = Not IsVELVATRA()

        ' Every constructor ends in Clear, directly or through the array constructor, so the
        ' timestamp and log directory are fixed once per object and reused by all later runs.
        Clear()
    End Sub

    ' Constructor for partial sync, downloading and importing orders and customers from the web
    ' store, using saved templates.
    Public Sub New(ByVal User As User, ByVal TemplateIDs As List(Of String), ByVal Filters As List(Of FilterOperator), ByVal Reimport As Boolean)
        ' m_SyncState is left Nothing, so StartSync downloads every listed template. Filters are
        ' matched to templates by list position, and a Nothing entry or a list shorter than
        ' TemplateIDs lets the download phase build the incremental filter from the template's own
        ' options.
        MyBase.New(User, Nothing)
        m_TemplateIDs = TemplateIDs
        m_Filters = Filters
        m_Reimport = Reimport

        Clear()
    End Sub

    ' Constructor for full sync (default).
    Public Sub New(ByVal User As User, ByVal TemplateIDs As String(), ByVal Ranges As String(), ByVal Fields As String(), ByVal Reimport As Boolean)
        MyBase.New(User, Nothing)
        Dim i As Integer

        ' TemplateIDs, Ranges and Fields are parallel arrays: entry i of Ranges and Fields becomes
        ' m_Filters(i), which the download loop applies to the template at the same position.
        ' Fields must be at least as long as Ranges. A Nothing Ranges array leaves the filter list
        ' empty.
        m_TemplateIDs = New List(Of String)
        For i = LBound(TemplateIDs) To UBound(TemplateIDs)
            m_TemplateIDs.Add(TemplateIDs(i))
        Next i

        m_Filters = New List(Of FilterOperator)
        If Not Ranges Is Nothing Then
            For i = LBound(Ranges) To UBound(Ranges)
                ' Blank ranges and unrecognised field names still add a Nothing entry so later
                ' positions stay aligned; for example TemplateIDs {"A","B"}, Ranges {"", r},
                ' Fields {"", "OrderNumber"} gives filters {Nothing, parsed r}, so template A
                ' syncs incrementally and template B downloads exactly r.
                If Trim$(Ranges(i)) = "" Then
                    m_Filters.Add(Nothing)
                Else
                    If Fields(i) = "OrderDate" Then
                        m_Filters.Add(FilterOperator.ParseOrderDateRanges(Ranges(i)))
                    ElseIf Fields(i) = "OrderID" Then
                        m_Filters.Add(FilterOperator.ParseOrderIDs(Ranges(i)))
                    ElseIf Fields(i) = "OrderNumber" Then
                        m_Filters.Add(FilterOperator.ParseOrderNumberRanges(Ranges(i)))
                    Else
                        m_Filters.Add(Nothing)
                    End If
                End If
            Next i
        End If
        m_Reimport = Reimport

        Clear()
    End Sub

    ' Constructor for full sync (external).
    Public Sub New(ByVal User As User, ByVal TemplateID As String)
        ' A single blank range and field produce a single Nothing filter, so this template
        ' downloads incrementally from its saved last-order options.
        Me.New(User, New String() {TemplateID}, _
               New String() {""}, New String() {""}, False)
    End Sub

    ' Constructor for full sync (UI).
    Public Sub New(ByVal User As User, ByVal Template As ShoppingCartTemplate)
        Me.New(User, New String() {Template.TemplateID}, _
               New String() {""}, New String() {""}, False)
        ' Registering the passed object makes the download phase use this in-memory template
        ' instead of loading a fresh one from the database by ID.
        m_Templates = New Dictionary(Of String, ShoppingCartTemplate)
        m_Templates.Add(Template.TemplateID, Template)
    End Sub

    ''' <summary>
    ''' m_Timestamp names both the log directory here and the per-template temp directories through
    ''' GetTempDirectory, so every phase of every run on this object uses the same folders.
    ''' </summary>
    Private Sub Clear()
        m_Timestamp = Now
        m_LogDirectory = GetLogDirectory(m_User.Application, "WebStore", m_Timestamp)
    End Sub

    ''' <summary>
    ''' Builds &lt;configured log dir&gt;\&lt;Subdirectory&gt;\&lt;date&gt;\&lt;time&gt;.
    ''' ToString("s") yields the sortable form yyyy-MM-ddTHH:mm:ss; the first 10 characters give the
    ''' date folder and the text from position 12 gives HH:mm:ss with colons replaced, so a time of
    ''' 14:07:09 becomes the folder 14-07-09. An empty Subdirectory adds no level.
    ''' </summary>
    Public Shared Function GetLogDirectory(ByVal Application As Application, ByVal Subdirectory As String, ByVal Timestamp As Date) As String
        Return Application.Configuration.GetLogDirectory() & "\" & If(Subdirectory <> "", Subdirectory & "\", "") & Left(Timestamp.ToString("s"), 10) & "\" & Replace(Mid(Timestamp.ToString("s"), 12), ":", "-")
    End Function

    Public ReadOnly Property LogDirectory() As String
        Get
            Return m_LogDirectory
        End Get
    End Property

    ''' <summary>
    ''' Downloads only when there is neither a previous SyncState nor a preloaded recordset.
    ''' SyncProcess leaves m_SyncState set after each run, so calling StartSync a second time on the
    ''' same object skips downloading and imports only the states from the first run whose templates
    ''' logged no errors.
    ''' </summary>
    Public Sub StartSync() Implements IWebShoppingCartSync.StartSync
        m_DownloadData = m_SyncState Is Nothing And m_Recordset Is Nothing
        m_ReadData = True
        m_ProcessData = True
        m_WriteToDb = True
        m_OrdersXmlSchemaFilepath = ""
        m_CustomersXmlSchemaFilepath = ""
        m_OrderNumber = ""
        m_CustomerID = ""
        Start(AddressOf SyncProcess)
    End Sub

    ' Start the synchronization process with validation instead of importing into ACCTivate.
    Public Sub StartValidation() Implements IWebShoppingCartSync.StartValidation
        ' Unlike StartSync, a leftover SyncState does not stop the download, so each validation
        ' re-downloads unless a recordset was supplied. Because WriteToDb is False the processors
        ' only validate, the export phase is skipped and ImportComplete is never set, so
        ' validation can be repeated.
        m_DownloadData = m_Recordset Is Nothing
        m_ReadData = True
        m_ProcessData = True
        m_WriteToDb = False
        m_OrdersXmlSchemaFilepath = ""
        m_CustomersXmlSchemaFilepath = ""
        m_OrderNumber = ""
        m_CustomerID = ""
        Start(AddressOf SyncProcess)
    End Sub

    ''' <summary>
    ''' Schema mode: only the download phase runs. With m_ReadData False, DownloadTemplate returns
    ''' Nothing, so no TemplateState is recorded and the import and export phases are skipped
    ''' because m_ProcessData is False.
    ''' </summary>
    Public Sub StartGetSchema(ByVal OrdersXmlSchemaFilepath As String, ByVal CustomersXmlSchemaFilepath As String, ByVal OrderNumber As String, ByVal CustomerID As String) Implements IWebShoppingCartSync.StartGetSchema
        m_DownloadData = True
        m_ReadData = False
        m_ProcessData = False
        m_WriteToDb = False
        m_OrdersXmlSchemaFilepath = OrdersXmlSchemaFilepath
        m_CustomersXmlSchemaFilepath = CustomersXmlSchemaFilepath
        m_OrderNumber = OrderNumber
        m_CustomerID = CustomerID
        Start(AddressOf SyncProcess)
    End Sub

    ''' <summary>
    ''' Returns the Exception column of the first logged exception row, or Nothing when none was
    ''' logged.
    ''' </summary>
    Public ReadOnly Property Exception() As Exception Implements IWebShoppingCartSync.Exception
        Get
            If m_Log.Exceptions.Count > 0 Then
                Return CType(m_Log.Exceptions(0)("Exception"), Exception)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' File.CreateText overwrites any existing file at Directory\Filename and writes UTF-8 text.
    ''' </summary>
    Public Shared Sub WriteText(ByVal Directory As String, ByVal Filename As String, ByVal Text As String)
        Using File As System.IO.StreamWriter = System.IO.File.CreateText(Directory & "\" & Filename)
            File.Write(Text)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the template's generated mapping stylesheet for one subdocument. TransformToACCTivate
    ''' later loads "&lt;SubdocumentID&gt;_mapping.xslt" from the temp directory, so this must run
    ''' before any download whose files are transformed.
    ''' </summary>
    Public Sub CreateMappingXslt(ByVal Template As ShoppingCartTemplate, ByVal SubdocumentID As String, ByVal Directory As String, ByVal Filename As String)
        Using XsltFile As New System.IO.StreamWriter(Directory & "\" & Filename, _
                                                     False, _
                                                     System.Text.Encoding.UTF8)
            XsltFile.Write(Template.CreateMappingXslt(SubdocumentID))
        End Using
    End Sub

    ''' <summary>
    ''' One row with two scalar subqueries, so a missing option row comes back as NULL instead of
    ''' removing the row; concatenating with "" turns a null into an empty string. Empty values for
    ''' both mean nobody holds the web store lock.
    ''' </summary>
    Public Sub GetLockStatus(ByVal Session As Session, ByRef LogonID As String, ByRef Timestamp As String)
        Dim Row As DataRow
        Row = Session.Connections.ReturnDataRow("SELECT (SELECT [Value] FROM tbSystemOption WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopLogon') AS [Logon]" & _
                                                ", (SELECT [Value] FROM tbSystemOption WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopTime') AS [Time]", _
                                                "tbSystemOption")
        LogonID = CStr(Row.Value("Logon") & "")
        Timestamp = CStr(Row.Value("Time") & "")
    End Sub

    ''' <summary>
    ''' COM entry point: opens its own session for the lookup and disposes it afterwards.
    ''' </summary>
    Private Sub GetLockStatus(ByVal User As ACCTivateAppInterfaces.IUser, ByRef LogonID As String, ByRef Timestamp As String) Implements IWebShoppingCartSync.GetLockStatus
        Using Session As Session = DirectCast(User, User).OpenSession(15)
            GetLockStatus(Session, LogonID, Timestamp)
        End Using
    End Sub

    ''' <summary>
    ''' Test-and-set in a single batch: the UPDLOCK, HOLDLOCK hints keep both option rows locked
    ''' until COMMIT, so two callers cannot both see them empty and both claim the lock. The values
    ''' are written only when both are empty or missing (rows are inserted first if absent). The
    ''' returned LogonID and Timestamp are the values seen before the write, so two empty strings
    ''' mean this caller now holds the lock and anything else names the current holder.
    ''' </summary>
    Public Sub LockIfUnlocked(ByVal Session As Session, ByRef LogonID As String, ByRef Timestamp As String)
        Dim Row As DataRow
        Dim Command As New SqlClient.SqlCommand
        Command.CommandText = _
            "DECLARE @Logon AS VARCHAR(MAX) " & _
            "DECLARE @Time AS VARCHAR(MAX) " & _
            "BEGIN TRAN " & _
            "SELECT @Logon = (SELECT [Value] FROM tbSystemOption WITH (UPDLOCK, HOLDLOCK) WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopLogon')" & _
            ", @Time = (SELECT [Value] FROM tbSystemOption WITH (UPDLOCK, HOLDLOCK) WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopTime') " & _
            "IF COALESCE(@Logon, '') = '' AND COALESCE(@Time, '') = '' BEGIN " & _
            "  IF NOT EXISTS(SELECT * FROM tbSystemOption WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopLogon') " & _
            "  INSERT INTO tbSystemOption ([OptionGroup], [Option], [Value]) VALUES ('Lock', 'WebShopLogon', @CurrentLogon) " & _
            "  UPDATE tbSystemOption SET [Value] = @CurrentLogon WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopLogon' " & _
            "  IF NOT EXISTS(SELECT * FROM tbSystemOption WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopTime') " & _
            "  INSERT INTO tbSystemOption ([OptionGroup], [Option], [Value]) VALUES ('Lock', 'WebShopTime', @CurrentTime) " & _
            "  UPDATE tbSystemOption SET [Value] = @CurrentTime WHERE [OptionGroup] = 'Lock' AND [Option] = 'WebShopTime' " & _
            "END " & _
            "COMMIT TRAN " & _
            "SELECT @Logon AS [Logon], @Time AS [Time]"
        Command.Parameters.Add("CurrentLogon", SqlDbType.VarChar).Value = User.LogonID
        ' Same general date format that Lock writes, so every writer of the lock time uses one
        ' format.
        Command.Parameters.Add("CurrentTime", SqlDbType.VarChar).Value = Now.ToString("G")
        Row = Session.Connections.ReturnDataRow(Command, "tbSystemOption")
        LogonID = CStr(Row.Value("Logon") & "")
        Timestamp = CStr(Row.Value("Time") & "")
    End Sub

    Private Sub LockIfUnlocked(ByVal User As IUser, ByRef LogonID As String, ByRef Timestamp As String) Implements IWebShoppingCartSync.LockIfUnlocked
        Using Session As Session = DirectCast(User, User).OpenSession(15)
            LockIfUnlocked(Session, LogonID, Timestamp)
        End Using
    End Sub

    Public Property RecordsetUtilities() As IRecordsetUtilities Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.RecordsetUtilities
        Get
            Return m_RecordsetUtilities
        End Get
        Set(Value As IRecordsetUtilities)
            m_RecordsetUtilities = Value
        End Set
    End Property

    ''' <summary>
    ''' Unconditional claim: overwrites whatever holder is recorded, unlike LockIfUnlocked.
    ''' </summary>
    Public Sub Lock(ByVal Session As Session)
        Session.Company.SetOption("Lock", "WebShopLogon", Session.User.LogonID)
        Session.Company.SetOption("Lock", "WebShopTime", Now.ToString("G"))
    End Sub

    Private Sub Lock(ByVal User As ACCTivateAppInterfaces.IUser) Implements IWebShoppingCartSync.Lock
        Using Session As Session = DirectCast(User, User).OpenSession(15)
            Lock(Session)
        End Using
    End Sub

    ''' <summary>
    ''' Blanks both values instead of deleting the rows; LockIfUnlocked treats empty and missing the
    ''' same through COALESCE.
    ''' </summary>
    Public Sub Unlock(ByVal Session As Session)
        Session.Connections.ExecuteADODotNetCommand("UPDATE tbSystemOption SET [Value] = '' WHERE [OptionGroup] = 'Lock' AND [Option] IN ('WebShopLogon', 'WebShopTime')")
    End Sub

    Private Sub Unlock(ByVal User As ACCTivateAppInterfaces.IUser) Implements IWebShoppingCartSync.Unlock
        Using Session As Session = DirectCast(User, User).OpenSession(15)
            Unlock(Session)
        End Using
    End Sub

    ''' <summary>
    ''' Every connector opened by this class gets the shared log and the shared transform cache
    ''' through its ConnectorState.
    ''' </summary>
    Private Sub OpenConnector(ByVal Session As Session, ByVal Template As ShoppingCartTemplate, ByVal TempDirectory As String)
        SetStateAndOpenConnector(New ConnectorState(Session, Template, TempDirectory, Me.Log, m_Transforms))
    End Sub

    ''' <summary>
    ''' The new connector is opened before the previous one is closed, then replaces it. m_State is
    ''' kept only when a connector was actually returned, so m_State and m_Connector are either both
    ''' set or both Nothing afterwards.
    ''' </summary>
    Friend Sub SetStateAndOpenConnector(ByVal State As ConnectorState)
        Dim Connector As ShoppingCartConnector = State.OpenConnector()

        If Not m_Connector Is Nothing Then
            m_Connector.Close()
        End If
        m_Connector = Connector

        If Connector Is Nothing Then
            m_State = Nothing
        Else
            m_State = State
        End If
    End Sub

    ''' <summary>
    ''' Joins with commas and puts ", and " before the last item: {"A","B","C"} gives "A, B, and C",
    ''' {"A","B"} gives "A, and B", one item gives just that item, and an empty array (UBound -1)
    ''' gives "".
    ''' </summary>
    Private Function FormatList(ByVal Values As String()) As String
        Dim TS As New System.Text.StringBuilder
        Dim i As Integer
        For i = 0 To UBound(Values)
            If i <> 0 Then
                If i = UBound(Values) Then
                    TS.Append(", and ")
                Else
                    TS.Append(", ")
                End If
            End If
            TS.Append(Values(i))
        Next
        Return TS.ToString
    End Function

    ''' <summary>
    ''' Connectivity-type failures are logged as two notes, the message plus a hint about the
    ''' template's source settings; security negotiation failures also mention the username and
    ''' password. Every other exception type is logged as a crash. An exception raised while logging
    ''' is swallowed unless m_Debug is set. With m_Debug set the original exception is rethrown
    ''' after logging, which aborts the caller's per-template loop.
    ''' </summary>
    Friend Sub HandleException(ByVal Ex As Exception)
        Try
            If TypeOf Ex Is ACCTivateException Then
                Me.Log.LogNote(Ex.Message, Log.EntryType.ErrorNote, False, Ex, False)
            ElseIf TypeOf Ex Is System.Net.WebException Or TypeOf Ex Is System.Web.Services.Protocols.SoapException Or TypeOf Ex Is InvalidOperationException Or TypeOf Ex Is System.Xml.XmlException Or TypeOf Ex Is ServiceModel.EndpointNotFoundException Or TypeOf Ex Is TimeoutException Then
                Me.Log.LogNote("An error occurred trying to contact the server: " & Ex.Message, Log.EntryType.ErrorNote, False, Ex, False)
                Me.Log.LogNote("Please verify that the Source URL in the Web Store import template is correct.", Log.EntryType.ErrorNote, False, Nothing, False)
            ElseIf TypeOf Ex Is ServiceModel.Security.SecurityNegotiationException Then
                Me.Log.LogNote("An error occurred trying to contact the server: " & Ex.Message, Log.EntryType.ErrorNote, False, Ex, False)
                Me.Log.LogNote("Please verify that the Source URL, Username, and Password in the Web Store import template is correct.", Log.EntryType.ErrorNote, False, Nothing, False)
            Else
                Me.Log.LogCrash("", Ex)
            End If
        Catch Ex2 As Exception
            If m_Debug Then
                PreserveStackTrace(Ex2)
                Throw
            End If
        End Try

        If m_Debug Then
            PreserveStackTrace(Ex)
            Throw Ex
        End If
    End Sub

    ''' <summary>
    ''' Merges clauses with OR. A Nothing ValueToAdd changes nothing, a Nothing Filter simply takes
    ''' the value, an existing "Or" node (exact, case-sensitive match) is extended in place, and
    ''' anything else is wrapped in a new "Or". For example, adding OrderNumber=5, then
    ''' OrderNumber=7, then OrderNumber&gt;100 to Nothing gives Or[=5, =7, &gt;100].
    ''' </summary>
    Private Sub AddOrClause(ByRef Filter As FilterOperator, ByVal ValueToAdd As FilterOperator)
        If Not ValueToAdd Is Nothing Then
            If Filter Is Nothing Then
                Filter = ValueToAdd
            ElseIf TypeOf Filter Is LogicalOperator AndAlso String.Compare(DirectCast(Filter, LogicalOperator).Op, "Or") = 0 Then
                DirectCast(Filter, LogicalOperator).Operations.Add(ValueToAdd)
            Else
                Dim L As New List(Of FilterOperator)
                L.Add(Filter)
                L.Add(ValueToAdd)
                Filter = New LogicalOperator("Or", L)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs one full or partial sync. The download phase fills TemplateStates and m_SyncState, the
    ''' import phase runs the processors inside an optional single transaction, and the export phase
    ''' uploads back to the stores. Each phase ends early with an Exit Sub when Log.Errors is
    ''' non-empty; the Finally block still writes the message log in every case.
    ''' </summary>
    Private Sub SyncProcess()
        Dim Prog As ProgressTracker = Me.ProgressTracker
        ' LogDebug is True here, so the log directory is created up front and Messages.txt is
        ' written in the Finally block.
        Dim LogDebug As Boolean = True
        Try
            Using Session As Session = Me.User.OpenSession(15)
                Dim i As Integer
                If LogDebug Then
                    If Not IO.Directory.Exists(m_LogDirectory) Then
                        MkDir(m_LogDirectory)
                    End If
                End If

                Dim TemplateStates As New Dictionary(Of String, TemplateState)
                Dim ImportTemplateIDs As List(Of String)
                Dim DownloadTemplateIDs As List(Of String)
                Dim ts As TemplateState

                ' A fresh SyncState is created whenever this run downloads, so earlier states are
                ' discarded. Otherwise the previous state is reused: no template is downloaded and
                ' only states whose templates finished their last run with zero errors are
                ' imported and exported.
                If m_DownloadData OrElse m_SyncState Is Nothing Then
                    ImportTemplateIDs = m_TemplateIDs
                    DownloadTemplateIDs = m_TemplateIDs
                    m_SyncState = New SyncState
                Else
                    ' Partial sync
                    ImportTemplateIDs = New List(Of String)
                    DownloadTemplateIDs = New List(Of String)
                    For Each ts In m_SyncState.TemplateStates
                        If ts.ErrorCount = 0 Then
                            ImportTemplateIDs.Add(ts.Template.TemplateID)
                            TemplateStates.Add(ts.Template.TemplateID, ts)
                        End If
                    Next
                End If

                ' Counts the phases that will actually run, using the same conditions that guard
                ' each phase below, so the outer progress divides into one to three steps.
                Dim ProgressItemPosition As Integer = 0
                Dim ProgressItemCount As Integer = 0
                If DownloadTemplateIDs.Count > 0 Then ProgressItemCount += 1
                If Not m_SyncState.ImportComplete AndAlso m_ProcessData Then ProgressItemCount += 1
                If m_ProcessData And m_WriteToDb And m_Recordset Is Nothing Then ProgressItemCount += 1

                Log.LogNote("** Starting " & If(m_Recordset Is Nothing, "sync", "import") & " for " & FormatList(m_TemplateIDs.ToArray) & " in the " & Session.Company.CompanyID & " company", Log.EntryType.InformationNote, False, Nothing, False)

                ' Download phase
                If DownloadTemplateIDs.Count > 0 Then
                    Prog.SetProgress("Downloading", ProgressItemPosition, ProgressItemCount, New ProgressTracker())
                    Dim Import_Prog As ProgressTracker = Prog.Subprogress
                    For i = 0 To DownloadTemplateIDs.Count - 1
                        Dim TemplateID = DownloadTemplateIDs.Item(i)
                        Import_Prog.SetProgress("Web Store '" & TemplateID & "'", i, DownloadTemplateIDs.Count, New ProgressTracker())

                        ' Every log entry written inside this block is tagged with the template
                        ' ID.
                        Using Log.Context.OpenTemplateSection(TemplateID, "")
                        Try
                            ' A template registered through the UI constructor is used as is; any
                            ' other is loaded from the database by ID.
                            Dim Template As ShoppingCartTemplate = If(m_Templates IsNot Nothing AndAlso m_Templates.ContainsKey(TemplateID), m_Templates.Item(TemplateID), New ShoppingCartTemplate(Session, TemplateID))
                            ' Guards TemplateStates.Add below, so a template ID listed twice is
                            ' downloaded only once.
                            If Not TemplateStates.ContainsKey(TemplateID) Then
                                ' Error and warning counts are snapshotted so the difference after
                                ' DownloadTemplate can be charged to this template's state.
                                Dim ErrorCount = Log.Errors.Count
                                Dim WarningCount = Log.Warnings.Count

                                Dim LastOrder = Trim(Template.GetOption("Source", "LastOrder"))
                                Dim LastOrderTimestamp = Trim(Template.GetOption("Source", "LastOrderTimestamp"))
                                Dim ImportCustomers = CBoolean(Template.GetOption(("Customer"), "ImportCustomers"), False, False)
                                Dim Filter As FilterOperator = Nothing
                                ' An explicit filter at the template's position wins; otherwise
                                ' the filter is assembled from skipped-order retries and the saved
                                ' last order number or timestamp.
                                If Not m_Filters Is Nothing AndAlso i < m_Filters.Count AndAlso Not m_Filters(i) Is Nothing Then
                                    Filter = m_Filters(i)
                                    Log.LogNote("* Downloading orders where " & Filter.ToString & If(ImportCustomers, " and associated customers", "") & " from Web Store '" & Template.TemplateID & "'", Log.EntryType.InformationNote, False, Nothing, False)
                                Else
                                    ' Retry skipped orders
                                    Dim AutoRetrySkippedOrders = CBoolean(Template.GetOption("Source", "AutoRetrySkippedOrders"), False, False)
                                    If AutoRetrySkippedOrders Then
                                        ' The column aliases match the filter field names so that
                                        ' Row(Field) below reads the right column for either
                                        ' choice.
                                        Dim SQL = "SELECT WebId AS OrderNumber, WebInternalId AS OrderID" & _
                                                  " FROM tbImportSkipped" & _
                                                  " WHERE GUIDTemplate = " & DBQuote(Template.GUIDTemplate, False)
                                        Dim Skipped = Session.Connections.ReturnDataTable(SQL, "tbImportSkipped", False)
                                        Dim Field As String
                                        If (Not Template.FileTypeRow Is Nothing AndAlso CBool(Template.FileTypeRow("SupportsOrderNumberRanges"))) Then
                                            Field = "OrderNumber"
                                        ElseIf (Not Template.FileTypeRow Is Nothing AndAlso CBool(Template.FileTypeRow("SupportsOrderIds"))) Then
                                            Field = "OrderID"
                                        Else
                                            Field = ""
                                        End If
                                        If Field <> "" Then
                                            Dim Row As DataRow
                                            For Each Row In Skipped.Rows
                                                AddOrClause(Filter, New ComparisonOperator(Field, "=", CStr2(Row(Field))))
                                            Next
                                        End If
                                    End If

                                    ' Incremental filter. Without timestamp sync the saved last
                                    ' order number is used: "1050" parses as an integer and
                                    ' compares numerically, while a non-numeric value such as
                                    ' "A-1050" compares as text.
                                    Dim UpdateByTimestampFilter As FilterOperator = Nothing
                                    Dim LastOrderDate As Date
                                    If Not Template.SyncByTimestamp AndAlso LastOrder <> "" Then
                                        Dim LastOrderNumber As Integer? = CInt2(LastOrder, Nothing)
                                        If LastOrderNumber Is Nothing Then
                                            UpdateByTimestampFilter = New ComparisonOperator("OrderNumber", ">", LastOrder)
                                        Else
                                            UpdateByTimestampFilter = New ComparisonOperator("OrderNumber", ">", CInt2(LastOrder, 0))
                                        End If
                                        Log.LogNote("* Downloading orders since order number " & LastOrder & If(AutoRetrySkippedOrders AndAlso Not Filter Is Nothing, " and skipped orders", "") & If(ImportCustomers, " and associated customers", "") & " from Web Store '" & Template.TemplateID & "'", Log.EntryType.InformationNote, False, Nothing, False)
                                    ElseIf Template.SyncByTimestamp AndAlso LastOrderTimestamp <> "" AndAlso TryParseDate(LastOrderTimestamp, "u", Globalization.CultureInfo.InvariantCulture, LastOrderDate) Then
                                        ' Moves the cut-off back by the clock-skew allowance, 1
                                        ' minute when the option does not parse and always taken
                                        ' as a positive number. The arithmetic is done in UTC and
                                        ' converted back to local time: with a saved 10:30:00 and
                                        ' an allowance of 5, the filter becomes OrderDate >
                                        ' 10:25:00.
                                        Dim ClockSkewAllowance As Integer? = CInt2(Template.GetOption("Source", "ClockSkewAllowance"), 1)
                                        Dim ClockSkewAllowanceMins As Integer = Math.Abs(ClockSkewAllowance.Value)
                                        Dim SubtractDateTime As Date = LastOrderDate.ToUniversalTime
                                        SubtractDateTime = SubtractDateTime.AddMinutes(-ClockSkewAllowanceMins)
                                        LastOrderDate = SubtractDateTime.ToLocalTime
                                        UpdateByTimestampFilter = New ComparisonOperator("OrderDate", ">", LastOrderDate)
                                        Log.LogNote("* Downloading orders since " & FormatDate(LastOrderDate, "", Globalization.CultureInfo.CurrentCulture) & If(AutoRetrySkippedOrders AndAlso Not Filter Is Nothing, " and skipped orders", "") & If(ImportCustomers, " and associated customers", "") & " from Web Store '" & Template.TemplateID & "'", Log.EntryType.InformationNote, False, Nothing, False)
                                    Else
                                        Log.LogNote("* Downloading all orders" & If(AutoRetrySkippedOrders AndAlso Not Filter Is Nothing, " including skipped orders", "") & If(ImportCustomers, " and associated customers", "") & " from Web Store '" & Template.TemplateID & "'", Log.EntryType.InformationNote, False, Nothing, False)
                                    End If
                                    ' The incremental clause is ORed with any retry clauses, e.g.
                                    ' Or[OrderNumber=17, OrderNumber>1050], so skipped orders are
                                    ' fetched in the same download.
                                    AddOrClause(Filter, UpdateByTimestampFilter)
                                End If
                                ' Nothing comes back when the template is not a web store, when
                                ' errors were logged, or in schema mode; such templates get no
                                ' state and are not imported.
                                Dim TemplateState = DownloadTemplate(Session, Import_Prog.Subprogress, Filter, Template)
                                If TemplateState IsNot Nothing Then
                                    TemplateStates.Add(TemplateID, TemplateState)
                                    m_SyncState.TemplateStates.Add(TemplateState)
                                    ' Only templates that produced a state keep their error and
                                    ' warning totals, which a later partial sync reads to decide
                                    ' what to import.
                                    TemplateState.ErrorCount += Log.Errors.Count - ErrorCount
                                    TemplateState.WarningCount += Log.Warnings.Count - WarningCount
                                End If
                            End If
                        Catch ex As ACCTivateCancelException
                            Throw
                        Catch Ex As Exception
                            HandleException(Ex)
                        End Try
                        End Using
                    Next

                    ' If there were errors, end the process. Don't move to the processing phase.
                    If Log.Errors.Count > 0 Then
                        ' Log.Errors covers every template, so an error in one template also stops
                        ' the import of all others; the states already stored in m_SyncState
                        ' remain for a later partial run.
                        Import_Prog.SetProgress("Stopped", 100, 100, Nothing)
                        Log.LogNote("** Stopped due to exceptions", Log.EntryType.InformationNote, False, Nothing, False)
                        Exit Sub
                    Else
                        Import_Prog.SetProgress("Download complete", 100, 100, Nothing)
                    End If

                    ProgressItemPosition += 1
                End If

                ' Convert phase
                If Not m_SyncState.ImportComplete AndAlso m_ProcessData Then
                    Prog.SetProgress(If(m_WriteToDb, "Importing", "Validating"), ProgressItemPosition, ProgressItemCount, New ProgressTracker())
                    Dim Import_Prog As ProgressTracker = Prog.Subprogress

                    ' The single transaction is opened only when writing in one-transaction mode;
                    ' in every other case the processors handle their own commits.
                    Dim Tx As Transaction = If(m_WriteToDb AndAlso m_OneGiantTransaction, Session.Connections.BeginTransaction, Nothing)
                    Try
                        For i = 0 To ImportTemplateIDs.Count - 1
                            Dim TemplateID = ImportTemplateIDs.Item(i)
                            Import_Prog.SetProgress("Web Store " & TemplateID, i, ImportTemplateIDs.Count, New ProgressTracker())

                            Using TemplateSection = Log.Context.OpenTemplateSection(TemplateID, "")
                            Try
                                ' Templates whose download produced no state are passed over here
                                ' and in the export phase.
                                If TemplateStates.ContainsKey(TemplateID) Then
                                    Dim TemplateState As TemplateState = TemplateStates.Item(TemplateID)
                                    Dim ErrorCount = Log.Errors.Count
                                    Dim WarningCount = Log.Warnings.Count

                                    Log.LogNote("* " & If(m_WriteToDb, "Importing", "Validating") & " data from Web Store '" & TemplateState.Template.TemplateID & "'", Log.EntryType.InformationNote, False, Nothing, False)

                                    ImportTemplate(Session, Import_Prog.Subprogress, TemplateState, m_Reimport, m_WriteToDb)

                                    TemplateState.ErrorCount += Log.Errors.Count - ErrorCount
                                    TemplateState.WarningCount += Log.Warnings.Count - WarningCount
                                End If
                            Catch ex As ACCTivateCancelException
                                Throw
                            Catch Ex As Exception
                                HandleException(Ex)
                            End Try
                            End Using
                        Next

                        ' Commits only when writing with no errors and either warnings are allowed
                        ' or there are none; otherwise the transaction is disposed without a
                        ' commit.
                        If m_WriteToDb AndAlso Log.Errors.Count = 0 AndAlso (Not m_RollbackOnWarnings OrElse Log.Warnings.Count = 0) Then
                            If Not Tx Is Nothing Then Tx.Commit()
                        End If
                    Finally
                        If Not Tx Is Nothing Then Tx.Dispose()
                    End Try

                    ' A second transaction for pushing customers queued during the import, run
                    ' only under the same success conditions as the commit above.
                    If m_WriteToDb And Log.Errors.Count = 0 And (Log.Warnings.Count = 0 Or Not m_RollbackOnWarnings) Then
                        Using IntacctTx As Transaction = Session.Connections.BeginTransaction()
                            ' Gated by the company's JITSync option. An empty return from
                            ' SyncOneCustomerEntry counts as a failure: the error message is
                            ' logged and the customer record is deleted.
                            If Session.Company.GetOptionBool("Intacct", "JITSync") Then
                                Dim Database As Intacct = New Intacct(Session)
                                Dim Customer As ACCTivate.Documents.Customer

                                For Each Customer In m_SyncState.PendingIntacctCustomers
                                    If Database.SyncOneCustomerEntry(Intacct.EventLogOperation.eloInsert, New Guid(Customer.GUIDCustomer), "", True) = "" Then
                                        m_Log.LogNote(String.Format("Customer {0}: {1}", Customer.CompanyName, Database.ErrorMessage), Log.EntryType.ErrorNote, False, Nothing, False)

                                        ' Get rid of the customer so the errors aren't repeated every sync.
                                        Customer.Delete()
                                        Customer.Update(True)
                                    End If
                                Next
                            End If

                            IntacctTx.Commit()
                        End Using
                    End If

                    ' Outcome order matters: errors in one-transaction mode are reported as a roll
                    ' back, then warnings under the rollback flag, then any other errors. Only the
                    ' success branch marks ImportComplete, and only when writing, so a validation
                    ' run leaves it False.
                    If m_WriteToDb AndAlso m_OneGiantTransaction AndAlso Log.Errors.Count > 0 Then
                        Import_Prog.SetProgress("Stopped", 100, 100, Nothing)
                        Log.LogNote("** Rolled back import due to exceptions", Log.EntryType.InformationNote, False, Nothing, False)
                        Exit Sub
                    ElseIf m_WriteToDb AndAlso m_RollbackOnWarnings AndAlso Log.Warnings.Count > 0 Then
                        Import_Prog.SetProgress("Rolled back", 100, 100, Nothing)
                        Log.LogNote("** Rolled back import due to warnings", Log.EntryType.InformationNote, False, Nothing, False)
                        Exit Sub
                    ElseIf Log.Errors.Count > 0 Then
                        Import_Prog.SetProgress("Stopped", 100, 100, Nothing)
                        Log.LogNote("** Stopped due to exceptions", Log.EntryType.InformationNote, False, Nothing, False)
                        Exit Sub
                    Else
                        If m_WriteToDb Then m_SyncState.ImportComplete = True
                        Prog.SetProgress((If(m_WriteToDb, "Import", "Validation")) & " complete", 100, 100, Nothing)
                    End If

                    ProgressItemPosition += 1
                End If

                ' Export phase
                If m_ProcessData And m_WriteToDb And m_Recordset Is Nothing Then
                    Prog.SetProgress("Exporting", ProgressItemPosition, ProgressItemCount, New ProgressTracker())
                    Dim Import_Prog As ProgressTracker = Prog.Subprogress

                    For i = 0 To ImportTemplateIDs.Count - 1
                        Dim TemplateID = ImportTemplateIDs.Item(i)
                        Import_Prog.SetProgress("Web Store '" & TemplateID & "'", i, ImportTemplateIDs.Count, New ProgressTracker())

                        Using TemplateSection = Log.Context.OpenTemplateSection(TemplateID, "")
                        Try
                            If TemplateStates.ContainsKey(TemplateID) Then
                                Dim TemplateState As TemplateState = TemplateStates.Item(TemplateID)
                                Dim ErrorCount = Log.Errors.Count
                                Dim WarningCount = Log.Warnings.Count

                                Log.LogNote("* Exporting data to Web Store '" & TemplateState.Template.TemplateID & "'", Log.EntryType.InformationNote, False, Nothing, False)

                                ExportTemplate(Session, Import_Prog.Subprogress, TemplateState)

                                TemplateState.ErrorCount += Log.Errors.Count - ErrorCount
                                TemplateState.WarningCount += Log.Warnings.Count - WarningCount
                            End If
                        Catch ex As ACCTivateCancelException
                            Throw
                        Catch Ex As Exception
                            HandleException(Ex)
                        End Try
                        End Using
                    Next

                    If Log.Errors.Count > 0 Then
                        Import_Prog.SetProgress("Stopped", 100, 100, Nothing)
                        Log.LogNote("** Stopped due to exceptions", Log.EntryType.InformationNote, False, Nothing, False)
                        Exit Sub
                    Else
                        Import_Prog.SetProgress("Complete", 100, 100, Nothing)
                    End If

                    ProgressItemPosition += 1
                End If
            End Using

            Log.LogNote("Complete", Log.EntryType.InformationNote, False, Nothing, False)
            Prog.SetProgress("Complete", 100, 100, Nothing)
        Catch ex As ACCTivateCancelException
            Prog.SetProgress("Operation canceled by user", 100, 100, Nothing)
        Catch ex As Exception
            Prog.SetProgress("Exception encountered", 100, 100, Nothing)
            HandleException(ex)
        Finally
            ' Save the log file to the temp directory
            Try
                ' Runs even after cancellation or a crash; a failure to write the file is routed
                ' through HandleException like any other error.
                If LogDebug Then   ' Only spend the extra effort to write the log if it is going to be used.
                    If m_LogDirectory <> "" Then
                        Me.Log.WriteLog(m_LogDirectory & "\Messages.txt")
                    End If
                End If
            Catch ex As Exception
                HandleException(ex)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Nothing unless the currently open connector implements IDecryptCCNumbers. ImportTemplate
    ''' opens the connector before the order import so this value is available to the order
    ''' processor.
    ''' </summary>
    Private ReadOnly Property DecryptCCNumbers() As IDecryptCCNumbers
        Get
            Return TryCast(m_Connector, IDecryptCCNumbers)
        End Get
    End Property

    ''' <summary>
    ''' The four wrappers below fix the subdocument ID and store-XSLT basename for each data type;
    ''' shipments and fulfillments pass False, so they do not apply the store XSLT here.
    ''' </summary>
    Private Sub TransformOrdersToACCTivate(ByVal State As ConnectorState, ByVal OrdersTempFileBasename As String, ByVal ApplyXslt As Boolean)
        TransformToACCTivate(State, "order", OrdersBasename, OrdersTempFileBasename, ApplyXslt)
    End Sub

    Private Sub TransformCustomersToACCTivate(ByVal State As ConnectorState, ByVal CustomersTempFileBasename As String, ByVal ApplyXslt As Boolean)
        TransformToACCTivate(State, "customer", CustomersBasename, CustomersTempFileBasename, ApplyXslt)
    End Sub

    Private Sub TransformShipmentsToACCTivate(ByVal State As ConnectorState, ByVal ShipmentsTempFileBasename As String)
        TransformToACCTivate(State, "shipment", ShipmentsBasename, ShipmentsTempFileBasename, False)
    End Sub

    Private Sub TransformFulfillmentsToACCTivate(ByVal State As ConnectorState, ByVal FulfillmentTempFileBasename As String)
        TransformToACCTivate(State, "fulfillment", FulfillmentsBasename, FulfillmentTempFileBasename, False)
    End Sub

    ''' <summary>
    ''' File chain for a basename such as "orders-1": orders-1.xml goes through the store XSLT into
    ''' orders-1-1.xml when ApplyXslt is True, then computed values produce orders-1-2.xml, and
    ''' "&lt;SubdocumentID&gt;_mapping.xslt" turns that into orders-1-acctivate.xml. A blank
    ''' basename or a missing input file leaves nothing written and raises no error. Me.ApplyXslt is
    ''' qualified because the Boolean parameter shares its name.
    ''' </summary>
    Private Sub TransformToACCTivate(ByVal State As ConnectorState, ByVal SubdocumentID As String, ByVal Basename As String, ByVal TempFileBasename As String, ByVal ApplyXslt As Boolean)
        If TempFileBasename <> "" Then
            If IO.File.Exists(State.TempDirectory & "\" & TempFileBasename & ".xml") Then
                Dim Filename = TempFileBasename & ".xml"
                If ApplyXslt Then
                    Dim NextFilename = TempFileBasename & "-1" & ".xml"
                    Me.ApplyXslt(State, Basename, Filename, NextFilename)
                    Filename = NextFilename
                End If
                ComputeXMLValues(State.Template, State.TempDirectory, SubdocumentID, Filename, TempFileBasename & "-2" & ".xml")
                State.Transform(State.TempDirectory, SubdocumentID & "_mapping.xslt", TempFileBasename & "-2" & ".xml", TempFileBasename & "-acctivate.xml")
            End If
        End If
    End Sub

    ' Fill out the pre-mapped, GUID-based values based on the template's maps.
    Protected Sub ComputeXMLValues(ByVal Template As ShoppingCartTemplate, ByVal TempDirectory As String, ByVal SubdocumentID As String, ByVal InFilename As String, ByVal OutFilename As String)
        Dim UTF8Enc As New System.Text.UTF8Encoding(False)
        Dim xml = System.IO.File.ReadAllText(TempDirectory & "\" & InFilename, UTF8Enc)
        Dim outxml = ShoppingCartTemplate.ComputeXmlValues.Compute(Template, SubdocumentID, xml)
        System.IO.File.WriteAllText(TempDirectory & "\" & OutFilename, outxml, UTF8Enc)
    End Sub

    ''' <summary>
    ''' Loads the existing aggregate file when one exists so repeated calls append to it; otherwise
    ''' starts an empty envelope with an Orders group in the default schema namespace.
    ''' </summary>
    Private Function OpenOrdersDocument(ByVal AggregatedOrdersFilepath As String) As XmlDocument
        Dim AggregatedOrdersDoc As New XmlDocument()

        If IO.File.Exists(AggregatedOrdersFilepath) Then
            AggregatedOrdersDoc.Load(AggregatedOrdersFilepath)
        Else
            ' Create the envelope.
            Dim EnvelopeElement As XmlElement = AggregatedOrdersDoc.CreateElement("Envelope", "http://www.acctivate.com/xmlschema/")
            AggregatedOrdersDoc.AppendChild(EnvelopeElement)

            ' Create tags.
            Dim OrdersElement As XmlElement = AggregatedOrdersDoc.CreateElement("Orders", "http://www.acctivate.com/xmlschema/")
            EnvelopeElement.AppendChild(OrdersElement)
        End If

        Return AggregatedOrdersDoc
    End Function

    Private Function NewCustomersDocument() As XmlDocument
        Return NewXmlDocument("Customers")
    End Function

    Private Function NewShipmentsDocument() As XmlDocument
        Return NewXmlDocument("Shipments")
    End Function

    ''' <summary>
    ''' Creates Envelope with one empty group child, both in the default schema namespace, which the
    ''' XPath queries in this class address with the "a" prefix.
    ''' </summary>
    Private Function NewXmlDocument(ByVal GroupElementName As String) As XmlDocument
        Dim Output As New XmlDocument()

        ' Create the envelope.
        Dim EnvelopeElement As XmlElement = Output.CreateElement("Envelope", "http://www.acctivate.com/xmlschema/")
        Output.AppendChild(EnvelopeElement)

        Dim Element = Output.CreateElement(GroupElementName, "http://www.acctivate.com/xmlschema/")
        EnvelopeElement.AppendChild(Element)

        Return Output
    End Function

    ''' <summary>
    ''' Loads the whole document and counts Order elements directly under Envelope/Orders; elements
    ''' in any other namespace or place are ignored.
    ''' </summary>
    Private Function CountOrders(ByVal Source As XmlReader) As Integer
        Dim SourceDoc As New XmlDocument()
        SourceDoc.Load(Source)
        Dim XPath As XPath.XPathNavigator = SourceDoc.CreateNavigator()
        Dim NSManager As XmlNamespaceManager = New XmlNamespaceManager(XPath.NameTable)
        NSManager.AddNamespace("a", "http://www.acctivate.com/xmlschema/")
        Dim OrderNodes As XPath.XPathNodeIterator = XPath.Select("/a:Envelope/a:Orders/a:Order", NSManager)
        Return OrderNodes.Count
    End Function

    Private Function AddOrders(ByVal Source As XmlReader, ByVal Destination As XmlDocument, ByVal DestinationNavigator As XPath.XPathNavigator) As Boolean
        Return AddItems(Source, "Orders", "Order", "WebOrderNumber", Destination, DestinationNavigator)
    End Function

    Private Function AddCustomers(ByVal Source As XmlReader, ByVal Destination As XmlDocument, ByVal DestinationNavigator As XPath.XPathNavigator) As Boolean
        Return AddItems(Source, "Customers", "Customer", "WebCustomerID", Destination, DestinationNavigator)
    End Function

    Private Function AddShipments(ByVal Source As XmlReader, ByVal Destination As XmlDocument, ByVal DestinationNavigator As XPath.XPathNavigator) As Boolean
        Return AddItems(Source, "Shipments", "Shipment", "WebShipmentID", Destination, DestinationNavigator)
    End Function

    ''' <summary>
    ''' Copies each Envelope/&lt;Group&gt;/&lt;Element&gt; from Source into the first matching group
    ''' of Destination and returns False, leaving Destination unchanged, when the source has none.
    ''' When IDElementName is given, an item whose ID already appears in Destination is skipped;
    ''' since Destination grows during the loop, duplicates inside the same source are dropped too.
    ''' Items with an empty ID, or calls with no ID element name, are always appended.
    ''' </summary>
    Private Function AddItems(ByVal Source As XmlReader, ByVal GroupElementName As String, ByVal ElementName As String, ByVal IDElementName As String, ByVal Destination As XmlDocument, ByVal DestinationNavigator As XPath.XPathNavigator) As Boolean
        Dim SourceDoc As New XmlDocument()
        SourceDoc.Load(Source)
        Dim XPath As XPath.XPathNavigator = SourceDoc.CreateNavigator()
        Dim NSManager As XmlNamespaceManager = New XmlNamespaceManager(XPath.NameTable)
        NSManager.AddNamespace("a", "http://www.acctivate.com/xmlschema/")
        Dim SourceNodes As XPath.XPathNodeIterator = XPath.Select("/a:Envelope/a:" & GroupElementName & "/a:" & ElementName, NSManager)

        If SourceNodes.Count = 0 Then
            Return False
        Else
            ' Append each item to its group in the target file.
            Dim NewNode As XmlNode
            Dim TargetNodes As XPath.XPathNodeIterator
            Dim FindValue As String

            Do While SourceNodes.MoveNext
                Dim OkToAdd = True
                If IDElementName <> "" Then
                    ' If the item already exists in the aggregate file, skip adding it again to support
                    ' building the file on repeated downloads. (For example if download separate from import.)
                    FindValue = GetXPathValue(SourceNodes.Current, "a:" & IDElementName, NSManager)
                    If FindValue <> "" Then
                        ' The ID value is attribute-encoded before being placed inside the
                        ' single-quoted XPath literal.
                        If DestinationNavigator.Select("/a:Envelope/a:" & GroupElementName & "/a:" & ElementName & "[a:" & IDElementName & "='" & System.Web.HttpUtility.HtmlAttributeEncode(FindValue) & "']", NSManager).Count <> 0 Then
                            OkToAdd = False
                        End If
                    End If
                End If

                If OkToAdd Then
                    ' When Destination has no group element the item is not added and no error is
                    ' raised.
                    TargetNodes = DestinationNavigator.Select("/a:Envelope/a:" & GroupElementName, NSManager)
                    If TargetNodes.MoveNext Then
                        ' ImportNode makes a deep copy owned by Destination; a node from another
                        ' document cannot be appended directly.
                        NewNode = Destination.ImportNode(CType(SourceNodes.Current, Xml.IHasXmlNode).GetNode, True)
                        CType(TargetNodes.Current, Xml.IHasXmlNode).GetNode.AppendChild(NewNode)
                    End If
                End If
            Loop

            ' Indicate success.
            Return True
        End If
    End Function

    Private Sub ApplyOrderXslt(ByVal State As ConnectorState, ByVal InFilename As String, ByVal OutFilename As String)
        ApplyXslt(State, OrdersBasename, InFilename, OutFilename)
    End Sub

    Private Sub ApplyCustomerXslt(ByVal State As ConnectorState, ByVal InFilename As String, ByVal OutFilename As String)
        ApplyXslt(State, CustomersBasename, InFilename, OutFilename)
    End Sub

    Private Sub ApplyFulfillmentXslt(ByVal State As ConnectorState, ByVal InFilename As String, ByVal OutFilename As String)
        ApplyXslt(State, FulfillmentsBasename, InFilename, OutFilename)
    End Sub

    Private Sub ApplyShipmentXslt(ByVal State As ConnectorState, ByVal InFilename As String, ByVal OutFilename As String)
        ApplyXslt(State, ShipmentsBasename, InFilename, OutFilename)
    End Sub

    ''' <summary>
    ''' Loads a store-specific stylesheet from the installation path named "Import" + WebStoreType +
    ''' Basename + a backend suffix, "QB" or "VELVATRA" depending on GetFinancialBackend(); for
    ''' example WebStoreType "X" with Basename "orders" under the QB backend gives
    ''' ImportXordersQB.xslt. It reads m_Connector, so a connector must be open.
    ''' </summary>
    Private Sub ApplyXslt(ByVal State As ConnectorState, ByVal Basename As String, ByVal InFilename As String, ByVal OutFilename As String)
        State.Transform(Me.User.Application.Configuration.GetACCTivatePath(), "Import" & m_Connector.WebStoreType & Basename & If(GetFinancialBackend() = Common.FinancialBackend.Quickbooks, "QB", "VELVATRA") & ".xslt", InFilename, OutFilename)
    End Sub

    ''' <summary>
    ''' Returns the one field name shared by every comparison in the filter tree, or "" when fields
    ''' differ, the filter is Nothing, or the node is neither a comparison nor a logical operator.
    ''' For example, Or[OrderNumber=5, OrderNumber&gt;9] gives "OrderNumber", while
    ''' Or[OrderNumber=5, OrderDate&gt;d] gives "".
    ''' </summary>
    Private Shared Function DetermineFilterField(ByVal Filter As FilterOperator) As String
        Dim Field As String = ""
        If TypeOf Filter Is ComparisonOperator Then
            Field = DirectCast(Filter, ComparisonOperator).Field
        ElseIf TypeOf Filter Is LogicalOperator Then
            Dim Op As FilterOperator
            For Each Op In DirectCast(Filter, LogicalOperator).Operations
                Dim NewField = DetermineFilterField(Op)
                If Field = "" Then
                    Field = NewField
                ElseIf NewField <> Field Then
                    Return ""
                End If
            Next
        End If
        Return Field
    End Function

    ''' <summary>
    ''' Requires the connector's type to implement the interface. Connectors that also implement
    ''' IConfiguration can still decline it at run time through ImplementsInterface. Returns False
    ''' when no connector is open.
    ''' </summary>
    Private Function ConnectorImplementsInterface(ByVal InterfaceType As Type) As Boolean
        If m_Connector Is Nothing Then Return False
        For Each it In m_Connector.GetType.GetInterfaces
            If it Is InterfaceType Then
                If TypeOf m_Connector IsNot IConfiguration OrElse DirectCast(m_Connector, IConfiguration).ImplementsInterface(InterfaceType) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ' Download a template in a web shop.
    Private Function DownloadTemplate(ByVal Session As Session, ByVal ProgressTracker As ProgressTracker, ByVal Filter As FilterOperator, ByVal Template As ShoppingCartTemplate) As TemplateState
        ' Opens the connector, validates the template, downloads and converts the store data into
        ' <temp>\orders-acctivate.xml and customers-acctivate.xml, then reads those into a new
        ' TemplateState. Whatever happens, the Finally block copies the temp files into the
        ' template's log folder when logging is on, deletes the temp directory and closes the
        ' connector, so nothing downloaded survives except the returned state.
        Dim Result As TemplateState = Nothing

        Dim SessionDirectory As String = ""
        Dim LogDirectory As String = ""
        Try
            ProgressTracker.SetProgress("Downloading Orders", -1, 1, Nothing)
            ProgressTracker.Subprogress = New ProgressTracker()

            ' Create the temporary directory.
            SessionDirectory = GetTempDirectory(Template)
            If Not IO.Directory.Exists(SessionDirectory) Then
                MkDir(SessionDirectory)
            End If
            If Template.WriteLog Then
                If Not IO.Directory.Exists(SessionDirectory & "\Protocol") Then MkDir(SessionDirectory & "\Protocol")
            End If

            ' Open the connector class.
            OpenConnector(Session, Template, SessionDirectory)
            Try

                Dim ImportOrders As Boolean
                Dim ImportCustomers As Boolean
                Dim ImportShipments As Boolean

                ' A web store template must have exactly one import row, exactly one source file
                ' row in the default view, and a document ID of "web" in any letter case;
                ' otherwise an error is logged and Nothing is returned.
                Dim NotWebStoreTemplate = False

                ImportOrders = CBoolean(m_Connector.State.Template.GetOption("Order", "ImportOrders"), False, False)
                ImportCustomers = CBoolean(m_Connector.State.Template.GetOption("Customer", "ImportCustomers"), False, False)
                ImportShipments = CBoolean(m_Connector.State.Template.GetOption("Shipment", "ImportShipments"), False, False)
                LogDirectory = m_LogDirectory & "\" & StripReservedCharsFromFilename(m_Connector.State.Template.TemplateID)
                If m_Connector.State.Template.WriteLog Then
                    If Not IO.Directory.Exists(LogDirectory) Then MkDir(LogDirectory)

                    Utilities.LogTemplateMapping(Session, LogDirectory, m_Connector.State.Template.TemplateID)
                End If

                ' Validate that this is really a web store template.
                m_Connector.State.Template.Document.LoadConversions(Log)
                If Not NotWebStoreTemplate Then
                    If m_Connector.State.Template.ImportTable.Rows.Count <> 1 Or Not m_Connector.State.Template.ImportSourceFileTable.DefaultView.Count = 1 Then
                        NotWebStoreTemplate = True
                    End If
                End If
                If Not NotWebStoreTemplate Then
                    If LCase(m_Connector.State.Template.DocumentID & "") <> "web" Then
                        NotWebStoreTemplate = True
                    End If
                End If
                If NotWebStoreTemplate Then
                    Log.LogNote("Template '" & m_Connector.State.Template.TemplateID & "' is not a web store.", Log.EntryType.ErrorNote, False, Nothing, False)
                    Return Result
                End If

                ' Checked before contacting the store so a cancelled run makes no requests.
                If Canceled Then
                    Log.LogNote("User canceled import, no orders created.", Log.EntryType.ErrorNote, False, Nothing, False)
                    Throw New ACCTivateCancelException("No orders created.")
                End If

                ' Login to the server if the connector requires it.
                If ConnectorImplementsInterface(GetType(IAuthorization)) Then
                    If Not CType(m_Connector, IAuthorization).IsAuthorized() Then Throw New ACCTivateException("Not yet authorized by web store.")
                End If

                ' Download the XML schema.
                If (m_OrdersXmlSchemaFilepath <> "" And m_OrderNumber <> "") _
                        Or (m_CustomersXmlSchemaFilepath <> "" And m_CustomerID <> "") Then
                    DownloadMetadata(ProgressTracker, m_Connector.State.Template, SessionDirectory)
                Else
                    ' The mapping stylesheets are written before downloading because the transform
                    ' chain inside the download reads them from this directory.
                    CreateMappingXslt(m_Connector.State.Template, "order", SessionDirectory, "order_mapping.xslt")
                    If ImportCustomers Then CreateMappingXslt(m_Connector.State.Template, "customer", SessionDirectory, "customer_mapping.xslt")

                    ' Download orders and customers from the web shop.
                    DownloadDocuments(ProgressTracker, m_Connector.State.Template, Filter, ImportOrders, ImportCustomers, ImportShipments)
                End If

                ' Quit if an exception was encountered.
                If Log.Errors.Count > 0 Then
                    Log.LogNote("Exception encountered, no orders created.", Log.EntryType.InformationNote, False, Nothing, False)
                    Return Result
                End If

                ' Quit if the connector was canceled.
                If Canceled Then
                    Log.LogNote("User canceled import, no orders created.", Log.EntryType.ErrorNote, False, Nothing, False)
                    Throw New ACCTivateCancelException("No orders created.")
                End If

                ' *** END TEMPLATE DOWNLOAD ***

                If m_ReadData Then
                    ' *** READ DATA ***
                    Result = New TemplateState()
                    Result.Template = m_Connector.State.Template

                    ' Read the information for the customer.
                    If IO.File.Exists(SessionDirectory & "\customers-acctivate.xml") Then
                        Using D As IDisposable = Log.Context.OpenSubdocumentSection("customer")
                            Result.Customers = ProcessCustomersFromXML.LoadXMLFile(SessionDirectory & "\customers-acctivate.xml")
                        End Using
                    End If

                    ' Read the information for the order.
                    If IO.File.Exists(SessionDirectory & "\orders-acctivate.xml") Then
                        Using D As IDisposable = Log.Context.OpenSubdocumentSection("order")
                            Result.Orders = ProcessOrdersFromXML.LoadXMLFile(SessionDirectory & "\orders-acctivate.xml", Nothing)
                        End Using
                    End If
                End If
            Catch ex As ACCTivateCancelException
                Log.LogNote("Operation canceled by user.", Log.EntryType.ErrorNote, False, Nothing, False)
                Throw
            End Try

            ' Update the screen with the current position.
            ProgressTracker.SetProgress("Download Complete", 1, 1, Nothing)
        Finally
            ' Delete the files in the temp directory.
            If Not m_Connector Is Nothing AndAlso m_Connector.State.TempDirectoryExists Then
                If m_Connector.State.Template.WriteLog Then
                    If LogDirectory <> "" AndAlso DirExists(LogDirectory) Then
                        CopyFiles(SessionDirectory, LogDirectory, True, False)
                    End If
                End If
                m_Connector.State.DeleteTempDirectory()
            End If

            ' Shut down the connector class.
            If Not m_Connector Is Nothing Then
                ' Close the connector class if it is open.
                m_Connector.Close()
                m_Connector = Nothing
            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Comparison for date strings: values the converter cannot parse are treated as blank, and
    ''' blanks sort first. ("", "") gives 0, ("", valid) gives -1, (valid, unparseable) gives 1, and
    ''' two valid dates compare with Date.Compare.
    ''' </summary>
    Public Shared Function DateStringComparison(ByVal Converter As IConvert, ByVal Value1 As String, ByVal Value2 As String) As Integer
        Dim Date1 As Date
        If Not Converter.TryParseDate(Value1, Date1) Then Value1 = ""
        Dim Date2 As Date
        If Not Converter.TryParseDate(Value2, Date2) Then Value2 = ""

        If Trim(Value1) = "" Then
            If Trim(Value2) = "" Then
                Return 0
            Else
                Return -1
            End If
        Else
            If Trim(Value2) = "" Then
                Return 1
            Else
                Return Date.Compare(Date1, Date2)
            End If
        End If
    End Function

    ''' <summary>
    ''' Fetches one sample order and/or customer for building template mappings. A generic connector
    ''' writes orders.xml and customers.xml itself; other connectors write "-partial-1" files that
    ''' are copied to those names, so only the first partial file counts. Each result then goes
    ''' through the store XSLT and is copied to the caller's schema path.
    ''' </summary>
    Private Sub DownloadMetadata(ByVal ProgressTracker As ProgressTracker, ByVal Template As ShoppingCartTemplate, ByVal TempDirectory As String)

        ' Step 1. Download the order for the order XML schema.
        If ConnectorImplementsInterface(GetType(IGenericDownload)) Then
            If m_OrderNumber <> "" And m_OrdersXmlSchemaFilepath <> "" Then
                ProgressTracker.SetProgress("Downloading Order " & m_OrderNumber, -1, 1, Nothing)
                DirectCast(m_Connector, IGenericDownload).Download(New ComparisonOperator("OrderNumber", "=", m_OrderNumber), "orders.xml", "customers.xml")
            End If
        Else
            If m_OrderNumber <> "" And m_OrdersXmlSchemaFilepath <> "" Then
                If ConnectorImplementsInterface(GetType(IDownloadOrdersByFilter)) Then
                    ProgressTracker.SetProgress("Downloading Order " & m_OrderNumber, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadOrdersByFilter).DownloadOrders(New ComparisonOperator("OrderNumber", "=", m_OrderNumber), OrdersBasename)
                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrdersByNumberRange)) Then
                    ProgressTracker.SetProgress("Downloading Order " & m_OrderNumber, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadOrdersByNumberRange).DownloadOrders( _
                                m_OrderNumber, _
                                m_OrderNumber, _
                                OrdersBasename)
                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrders)) Then
                    Dim L As New List(Of String)
                    L.Add(m_OrderNumber)
                    ProgressTracker.SetProgress("Downloading Order " & m_OrderNumber, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadOrders).DownloadOrders( _
                                L, _
                                OrdersBasename)
                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrder)) Then
                    ProgressTracker.SetProgress("Downloading Order " & m_OrderNumber, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadOrder).DownloadOrder( _
                        m_OrderNumber, _
                        OrdersBasename)
                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrderByID)) Then
                    ' Order-ID connectors receive the value given as the sample order number.
                    ProgressTracker.SetProgress("Downloading Order ID " & m_OrderNumber, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadOrderByID).DownloadOrder( _
                        m_OrderNumber, _
                        OrdersBasename)
                End If

                If IO.File.Exists(TempDirectory & "\orders-partial-1.xml") Then
                    IO.File.Copy(TempDirectory & "\orders-partial-1.xml", _
                                 TempDirectory & "\orders.xml")
                End If
            End If

            ' Step 2. Download the customer for the customer XML schema.
            If m_CustomerID <> "" And m_CustomersXmlSchemaFilepath <> "" Then
                If ConnectorImplementsInterface(GetType(IDownloadCustomers)) Then
                    Dim L As New List(Of String)
                    L.Add(m_CustomerID)
                    ProgressTracker.SetProgress("Downloading Customer " & m_CustomerID, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadCustomers).DownloadCustomers( _
                                L, _
                                CustomersBasename)
                ElseIf ConnectorImplementsInterface(GetType(IDownloadCustomer)) Then
                    ProgressTracker.SetProgress("Downloading Customer " & m_CustomerID, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadCustomer).DownloadCustomer( _
                        m_CustomerID, _
                        CustomersBasename)
                End If

                If IO.File.Exists(TempDirectory & "\customers-partial-1.xml") Then
                    IO.File.Copy(TempDirectory & "\customers-partial-1.xml", _
                                 TempDirectory & "\customers.xml")
                End If
            End If
        End If

        If IO.File.Exists(TempDirectory & "\orders.xml") Then
            ApplyOrderXslt(m_Connector.State, "orders.xml", "orders-1.xml")
            If IO.File.Exists(TempDirectory & "\orders-1.xml") Then IO.File.Copy(TempDirectory & "\orders-1.xml", m_OrdersXmlSchemaFilepath)
        End If

        If IO.File.Exists(TempDirectory & "\customers.xml") Then
            ApplyCustomerXslt(m_Connector.State, "customers.xml", "customers-1.xml")
            If IO.File.Exists(TempDirectory & "\customers-1.xml") Then IO.File.Copy(TempDirectory & "\customers-1.xml", m_CustomersXmlSchemaFilepath)
        End If
    End Sub

    ''' <summary>
    ''' A generic connector downloads orders and customers together and converts them straight from
    ''' orders.xml and customers.xml without a store XSLT; the early exit keeps DownloadCustomers
    ''' from running. Otherwise orders are downloaded first and customers are derived from them only
    ''' when both options are on, so customers with no downloaded order are never fetched here.
    ''' </summary>
    Private Sub DownloadDocuments(ByVal ProgressTracker As ProgressTracker, ByVal Template As ShoppingCartTemplate, ByVal Filter As FilterOperator, ByVal ImportOrders As Boolean, ByVal ImportCustomers As Boolean, ByVal ImportShipments As Boolean)
        ' Download orders.
        If ImportOrders Then
            If ConnectorImplementsInterface(GetType(IGenericDownload)) Then
                ' If the shopping cart uses the generic interface, the download routines are
                ' performed together.
                ProgressTracker.SetProgress("Downloading Orders" & If(Filter Is Nothing, "", " " & Filter.ToString), -1, 1, Nothing)
                DirectCast(m_Connector, IGenericDownload).Download(Filter, "orders.xml", If(ImportCustomers, "customers.xml", ""))
                If IO.File.Exists(m_Connector.State.TempDirectory & "\orders.xml") Then TransformOrdersToACCTivate(m_Connector.State, OrdersBasename, False)
                If IO.File.Exists(m_Connector.State.TempDirectory & "\customers.xml") Then TransformCustomersToACCTivate(m_Connector.State, CustomersBasename, False)
                Exit Sub
            Else
                DownloadOrders(ProgressTracker, Filter)
            End If
        End If

        If ImportOrders AndAlso ImportCustomers Then
            DownloadCustomers(ProgressTracker)
        End If
    End Sub

    ''' <summary>
    ''' A filter-capable connector receives the whole filter and writes "orders-1" files, which are
    ''' transformed and merged into orders-acctivate.xml. Other connectors are driven one request at
    ''' a time: a top-level OR over different fields is split so each part names a single field, and
    ''' NextRequestNumber is passed ByRef so every request gets its own "order-N" file name. With no
    ''' filter on this path nothing is downloaded.
    ''' </summary>
    Private Sub DownloadOrders(ByVal ProgressTracker As ProgressTracker, ByVal Filter As FilterOperator)
        Dim NextRequestNumber As Integer = 1

        ' Step 1. Find all of the orders that were updated since the last synchronization.
        If ConnectorImplementsInterface(GetType(IDownloadOrdersByFilter)) Then
            ProgressTracker.SetProgress("Downloading Orders" & If(Filter Is Nothing, "", " " & Filter.ToString), -1, 1, Nothing)
            DirectCast(m_Connector, IDownloadOrdersByFilter).DownloadOrders(Filter, "orders-1")
            TransformAndAggregateOrders(m_Connector.State.Template, _
                                        m_Connector.State.TempDirectory, _
                                         OrdersBasename, OrdersBasename)
        Else
            ' Download orders one at a time.
            If Not Filter Is Nothing Then
                ' Simplify the download filter, joining ANDs and ORs joining values for the same field.
                Filter = FilterOperator.GroupOrsByField(FilterOperator.Simplify(Filter))
                If String.Compare(Filter.Op, "Or") = 0 AndAlso DetermineFilterField(Filter) = "" Then
                    Dim LO As LogicalOperator = CType(Filter, LogicalOperator)
                    For Each op As FilterOperator In LO.Operations
                        ' Each operator will only apply to one field.
                        DownloadOrdersUsingSimpleFilter(ProgressTracker, m_Connector.State.Template, op, NextRequestNumber)
                    Next
                Else
                    DownloadOrdersUsingSimpleFilter(ProgressTracker, m_Connector.State.Template, Filter, NextRequestNumber)
                End If

                ' Aggregate the files together.
                TransformAndAggregateOrders(m_Connector.State.Template, _
                                            m_Connector.State.TempDirectory, _
                                            "order", OrdersBasename)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the single field the filter uses. For order numbers the connector capabilities
    ''' are tried in order: list download, range download, then single-order download. An
    ''' unsupported field or capability throws an ACCTivateException.
    ''' </summary>
    Private Sub DownloadOrdersUsingSimpleFilter(ByVal ProgressTracker As ProgressTracker, ByVal Template As ShoppingCartTemplate, ByVal Filter As FilterOperator, ByRef NextRequestNumber As Integer)
        Select Case DetermineFilterField(Filter)
            Case "OrderNumber"
                If Filter Is Nothing Then
                    Throw New ACCTivateException("Last order number option is not set.")
                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrders)) Then
                    Dim Numbers As New List(Of String)
                    Dim Local As String

                    ' Download a list of orders.
                    Dim Ranges = FilterOperator.ConvertToRanges(Filter, "OrderNumber", GetType(Int64))
                    For Each Model As Range In Ranges
                        If Model.StartValue = Model.EndValue AndAlso Model.StartValue <> "" Then
                            Numbers.Add(Model.StartValue)
                        End If
                    Next
                    If Numbers.Count > 0 Then
                        Local = "order-" & NextRequestNumber

                        ProgressTracker.SetProgress( _
                                    "Downloading Orders " & String.Join(", ", Numbers.ToArray), _
                                    -1, _
                                    1, _
                                    Nothing)
                        DirectCast(m_Connector, IDownloadOrders).DownloadOrders( _
                                    Numbers, _
                                    Local)
                        NextRequestNumber += 1
                    End If

                    ' True ranges are sent as range requests only when the connector also supports
                    ' them and the start is set; otherwise they are dropped without an error.
                    For Each Model As Range In Ranges
                        Local = "order-" & NextRequestNumber
                        If Model.StartValue <> Model.EndValue Then
                            If ConnectorImplementsInterface(GetType(IDownloadOrdersByNumberRange)) Then
                                If Model.StartValue <> "" Then
                                    Local = "order-" & NextRequestNumber
                                    ProgressTracker.SetProgress( _
                                                "Downloading Orders " & Model.StartValue & "-" & Model.EndValue, _
                                                -1, _
                                                1, _
                                                Nothing)
                                    DirectCast(m_Connector, IDownloadOrdersByNumberRange).DownloadOrders(Model.StartValue, Model.EndValue, Local)
                                    NextRequestNumber += 1
                                End If
                            Else
                                ' Do nothing if this connector does not support order range downloads.

                            End If
                        End If
                    Next
                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrdersByNumberRange)) Then
                    ' Every range becomes one range request, including ranges with a blank end.
                    Dim Ranges = FilterOperator.ConvertToRanges(Filter, "OrderNumber", GetType(Int64))
                    For Each Model As Range In Ranges
                        Dim Local = "order-" & NextRequestNumber
                        ProgressTracker.SetProgress( _
                                    "Downloading Orders " & Model.StartValue & "-" & Model.EndValue, _
                                    -1, _
                                    1, _
                                    Nothing)
                        DirectCast(m_Connector, IDownloadOrdersByNumberRange).DownloadOrders(Model.StartValue, Model.EndValue, Local)
                        NextRequestNumber += 1
                    Next

                ElseIf ConnectorImplementsInterface(GetType(IDownloadOrder)) Then
                    ' Download individual orders.
                    Dim Ranges = FilterOperator.ConvertToRanges(Filter, "OrderNumber", GetType(Int64))
                    ' Single values become one request each. For open or wide ranges the code
                    ' probes order by order: a fixed start walks upward and an end-only range
                    ' walks down toward 0, stopping at the first number that converts to zero
                    ' orders or at the end value. For example, a start of 1050 with a blank end
                    ' (read as -1) requests 1050, 1051, and so on until one comes back empty. Both
                    ' ends blank means nothing is requested.
                    For Each Model As Range In Ranges
                        If Model.StartValue = Model.EndValue AndAlso Model.StartValue <> "" Then
                            Dim Local = "order-" & NextRequestNumber
                            ProgressTracker.SetProgress( _
                                        "Downloading Order " & Model.StartValue, _
                                        -1, _
                                        1, _
                                        Nothing)
                            DirectCast(m_Connector, IDownloadOrder).DownloadOrder(Model.StartValue, Local)
                            NextRequestNumber += 1
                        Else

                            ' If the order range doesn't make any sense, don't bother with it.
                            Dim StartNumber As Int64 = CLng2(Model.StartValue, -1)
                            Dim EndNumber As Int64 = CLng2(Model.EndValue, -1)
                            If StartNumber = -1 AndAlso EndNumber = -1 Then
                                ' If both numbers were not assigned, that's all the orders.

                            Else
                                ' At least one of the ends is fixed.
                                Dim Direction As Int64
                                Dim EndValue As Int64
                                Dim LoopValue As Int64
                                If StartNumber = -1 Then
                                    ' The end is fixed.
                                    Direction = -1
                                    EndValue = 0
                                    LoopValue = EndNumber
                                Else
                                    ' The start is fixed.
                                    Direction = 1
                                    EndValue = EndNumber
                                    LoopValue = StartNumber
                                End If
                                Do
                                    Dim Local = "order-" & NextRequestNumber
                                    ProgressTracker.SetProgress( _
                                                "Downloading Order " & LoopValue, _
                                                -1, _
                                                1, _
                                                Nothing)
                                    DirectCast(m_Connector, IDownloadOrder).DownloadOrder(CStr(LoopValue), Local)
                                    ' Each probe is converted immediately so its order count
                                    ' decides whether to continue; a miss does not advance
                                    ' NextRequestNumber, so the next request reuses and overwrites
                                    ' that file name.
                                    TransformOrdersToACCTivate(m_Connector.State, Local, True)
                                    Dim LastOrderFound As Boolean
                                    If IO.File.Exists(m_Connector.State.TempDirectory & "\" & Local & "-acctivate.xml") Then
                                        Using SourceReader As XmlReader = XmlReader.Create(m_Connector.State.TempDirectory & "\" & Local & "-acctivate.xml")
                                            LastOrderFound = CountOrders(SourceReader) > 0
                                        End Using
                                    Else
                                        LastOrderFound = False
                                    End If
                                    If LastOrderFound AndAlso LoopValue <> EndValue Then
                                        LoopValue += Direction
                                        NextRequestNumber += 1
                                    Else
                                        If LastOrderFound Then NextRequestNumber += 1
                                        Exit Do
                                    End If
                                Loop
                            End If
                        End If
                    Next
                Else
                    Throw New ACCTivateException("Unsupported filter for downloading orders")
                End If

            Case "OrderDate"
                If ConnectorImplementsInterface(GetType(IDownloadOrdersByDateRange)) Then
                    If Filter Is Nothing Then
                        Throw New ACCTivateException("Last order date option is not set.")
                    End If

                    Dim Ranges = FilterOperator.ConvertToRanges(Filter, "OrderDate", GetType(Date))
                    For Each Model As Range In Ranges
                        Dim Local = "order-" & NextRequestNumber
                        ' Range bounds come back as strings; a blank bound becomes a Nothing date,
                        ' which is passed to the connector as an open end.
                        Dim StartDate = If(Model.StartValue = "", New Date?, Date.Parse(Model.StartValue))
                        Dim EndDate = If(Model.EndValue = "", New Date?, Date.Parse(Model.EndValue))
                        ProgressTracker.SetProgress( _
                                    "Downloading Orders " & StartDate & "..." & EndDate, _
                                    -1, _
                                    1, _
                                    Nothing)
                        DirectCast(m_Connector, IDownloadOrdersByDateRange).DownloadOrders( _
                            StartDate, _
                            EndDate, _
                            Local)
                        NextRequestNumber += 1
                    Next
                Else
                    Throw New ACCTivateException("Unsupported filter for downloading orders")
                End If

            Case "OrderID"
                If ConnectorImplementsInterface(GetType(IDownloadOrderByID)) Then
                    Dim Ranges = FilterOperator.ConvertToRanges(Filter, "OrderID", GetType(String))
                    ' Every range is checked before any request is made, so an order-ID range
                    ' fails without any partial download.
                    For Each Model As Range In Ranges
                        If Model.StartValue <> Model.EndValue Then
                            Throw New ACCTivateException("Ranges not supported for order ids")
                        End If
                    Next
                    For Each Model As Range In Ranges
                        Dim Local = "order-" & NextRequestNumber
                        ProgressTracker.SetProgress( _
                                    "Downloading Order ID " & Model.StartValue, _
                                    -1, _
                                    1, _
                                    Nothing)
                        DirectCast(m_Connector, IDownloadOrderByID).DownloadOrder( _
                            Model.StartValue, _
                            Local)
                        NextRequestNumber += 1
                    Next
                Else
                    Throw New ACCTivateException("Unsupported filter for downloading orders")
                End If

            Case ""
                ' Do nothing if no filter is provided.
                If Not Filter Is Nothing Then
                    Throw New ACCTivateException("Unsupported filter for downloading orders")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Collects distinct, non-empty WebCustomerID values from the converted order file in
    ''' first-seen order, skipping orders whose Deleted value is true. It downloads those customers
    ''' and writes a single customers-acctivate.xml for DownloadTemplate to read. When the order
    ''' file is missing or no IDs are found nothing is written, and a connector with neither
    ''' customer interface also writes nothing.
    ''' </summary>
    Private Sub DownloadCustomers(ByVal ProgressTracker As ProgressTracker)
        ' Read each order in the download. Create a list of each customer.
        Dim OrdersFilepath = m_Connector.State.TempDirectory & "\orders-acctivate.xml"
        If Not IO.File.Exists(OrdersFilepath) Then Exit Sub

        ' List of customer ids.
        Dim CustomerIds As New List(Of String)

        Dim XPathDoc As New XPath.XPathDocument(OrdersFilepath)
        Dim XPath As XPath.XPathNavigator = XPathDoc.CreateNavigator()
        Dim NSManager As New XmlNamespaceManager(XPath.NameTable)
        NSManager.AddNamespace("a", "http://www.acctivate.com/xmlschema/")
        Dim nodes As XPath.XPathNodeIterator = XPath.Select("/a:Envelope/a:Orders/a:Order", NSManager)
        Dim n As String
        Do While nodes.MoveNext()
            If Not CBoolean(GetXPathValue(nodes.Current, "a:Deleted", NSManager), False, False) Then
                n = GetXPathValue(nodes.Current, "a:WebCustomerID", NSManager)
                If n <> "" AndAlso Not CustomerIds.Contains(n) Then
                    CustomerIds.Add(n)
                End If
            End If
        Loop

        If CustomerIds.Count > 0 Then
            If ConnectorImplementsInterface(GetType(IDownloadCustomers)) Then
                ' Step 1. Download the customers.
                ProgressTracker.SetProgress("Downloading Customers " & String.Join(", ", CustomerIds.ToArray), -1, 1, Nothing)
                DirectCast(m_Connector, IDownloadCustomers).DownloadCustomers(CustomerIds, CustomersBasename)

                ' Step 2. Apply the customer downloads to the customer download file.
                If IO.File.Exists(m_Connector.State.TempDirectory & "\customers-partial-1.xml") Then
                    Dim CustomerDoc As XmlDocument = NewCustomersDocument()
                    Dim CustomerNavigator As XPath.XPathNavigator = CustomerDoc.CreateNavigator()

                    Dim i As Integer = 1
                    Dim Filepath As String
                    Dim Filename As String
                    Do
                        Filename = "customers-partial-" & i
                        Filepath = m_Connector.State.TempDirectory & "\" & Filename & ".xml"
                        If Not IO.File.Exists(Filepath) Then Exit Do
                        ApplyCustomerXslt(m_Connector.State, Filename & ".xml", Filename & "-1.xml")
                        TransformCustomersToACCTivate(m_Connector.State, Filename, True)
                        Using SourceReader As XmlReader = XmlReader.Create(m_Connector.State.TempDirectory & "\" & Filename & "-acctivate.xml")
                            AddCustomers(SourceReader, CustomerDoc, CustomerNavigator)
                        End Using
                        i += 1
                    Loop

                    Using Writer As XmlWriter = New XmlTextWriter(m_Connector.State.TempDirectory & "\customers-acctivate.xml", System.Text.Encoding.UTF8)
                        CustomerDoc.WriteTo(Writer)
                    End Using
                Else
                    ApplyCustomerXslt(m_Connector.State, "customers.xml", "customers-1.xml")
                    TransformCustomersToACCTivate(m_Connector.State, CustomersBasename, True)
                End If
            ElseIf ConnectorImplementsInterface(GetType(IDownloadCustomer)) Then
                ' Step 1. Download the customers one at a time.
                Dim CustomerDoc As XmlDocument = NewCustomersDocument()
                Dim CustomerNavigator As XPath.XPathNavigator = CustomerDoc.CreateNavigator()
                Dim i As Integer = 1
                Dim Filename As String
                ' One request per customer, written to customer-1, customer-2, and so on; IDs that
                ' return no file are skipped, and the rest are merged with duplicates removed by
                ' WebCustomerID.
                For Each WebCustomerID As String In CustomerIds
                    Filename = "customer-" & i
                    ProgressTracker.SetProgress("Downloading Customer " & WebCustomerID, -1, 1, Nothing)
                    DirectCast(m_Connector, IDownloadCustomer).DownloadCustomer(WebCustomerID, Filename)

                    If IO.File.Exists(m_Connector.State.TempDirectory & "\" & Filename & ".xml") Then
                        ApplyCustomerXslt(m_Connector.State, Filename & ".xml", Filename & "-1.xml")
                        TransformCustomersToACCTivate(m_Connector.State, Filename, True)
                        Using SourceReader As XmlReader = XmlReader.Create(m_Connector.State.TempDirectory & "\" & Filename & "-acctivate.xml")
                            AddCustomers(SourceReader, CustomerDoc, CustomerNavigator)
                        End Using
                    End If
                    i += 1
                Next

                Using Writer As XmlWriter = New XmlTextWriter(m_Connector.State.TempDirectory & "\customers-acctivate.xml", System.Text.Encoding.UTF8)
                    CustomerDoc.WriteTo(Writer)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts &lt;Basename&gt;-partial-1, -2, and so on up to the first missing number and
    ''' appends every item to one &lt;GroupElementName&gt; document, written as
    ''' &lt;Basename&gt;-acctivate.xml. The callers pass an empty ID element, so no duplicates are
    ''' removed. Without a first partial file the single &lt;Basename&gt;.xml is converted directly.
    ''' </summary>
    Private Sub TransformAndAggregate(ByVal SubdocumentID As String, ByVal GroupElementName As String, ByVal ElementName As String, ByVal IDElementName As String, ByVal Basename As String)
        If IO.File.Exists(m_Connector.State.TempDirectory & "\" & Basename & "-partial-1.xml") Then
            Dim AggregatedDoc As XmlDocument = NewXmlDocument(GroupElementName)
            Dim XPath As XPath.XPathNavigator = AggregatedDoc.CreateNavigator()

            Dim i As Integer = 1
            Dim OrdersFilename As String
            Dim OrdersFilepath As String
            Do
                OrdersFilename = Basename & "-partial-" & i
                OrdersFilepath = m_Connector.State.TempDirectory & "\" & OrdersFilename & ".xml"
                If Not IO.File.Exists(OrdersFilepath) Then Exit Do
                TransformToACCTivate(m_Connector.State, SubdocumentID, Basename, OrdersFilename, True)
                Using SourceReader As XmlReader = XmlReader.Create(m_Connector.State.TempDirectory & "\" & OrdersFilename & "-acctivate.xml")
                    AddItems(SourceReader, GroupElementName, ElementName, IDElementName, AggregatedDoc, XPath)
                End Using
                i += 1
            Loop

            Using Writer As XmlWriter = New XmlTextWriter(m_Connector.State.TempDirectory & "\" & Basename & "-acctivate.xml", System.Text.Encoding.UTF8)
                AggregatedDoc.WriteTo(Writer)
            End Using
        Else
            ' Apply the transform.
            TransformToACCTivate(m_Connector.State, SubdocumentID, Basename, Basename, True)
        End If
    End Sub

    ''' <summary>
    ''' Needs at least one date bound and a connector that supports date-range shipment downloads;
    ''' otherwise nothing happens. The mapping stylesheet is written after the download but before
    ''' TransformAndAggregate, which reads it.
    ''' </summary>
    Friend Sub DownloadShipments(ByVal ProgressTracker As ProgressTracker, ByVal StartDate As Date?, ByVal EndDate As Date?)
        If Not StartDate Is Nothing OrElse Not EndDate Is Nothing Then
            If ConnectorImplementsInterface(GetType(IDownloadShipmentsByDateRange)) Then
                ProgressTracker.SetProgress("Downloading Shipments" & If(StartDate Is Nothing, "", " from " & StartDate.ToString) & If(EndDate Is Nothing, "", " to " & EndDate.ToString), -1, 1, Nothing)
                DirectCast(m_Connector, IDownloadShipmentsByDateRange).DownloadShipmentsByDateRange(StartDate, EndDate, ShipmentsBasename)
                CreateMappingXslt(m_Connector.State.Template, "shipment", m_Connector.State.TempDirectory, "shipment_mapping.xslt")
                TransformAndAggregate("shipment", "Shipments", "Shipment", "", ShipmentsBasename)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as DownloadShipments, but for fulfillments; the merged file still uses the
    ''' Shipments/Shipment element names.
    ''' </summary>
    Friend Sub DownloadFulfillments(ByVal ProgressTracker As ProgressTracker, ByVal StartDate As Date?, ByVal EndDate As Date?)
        If Not StartDate Is Nothing OrElse Not EndDate Is Nothing Then
            If ConnectorImplementsInterface(GetType(IDownloadFulfillmentsByDateRange)) Then
                ProgressTracker.SetProgress("Downloading Fulfillments" & If(StartDate Is Nothing, "", " from " & StartDate.ToString) & If(EndDate Is Nothing, "", " to " & EndDate.ToString), -1, 1, Nothing)
                DirectCast(m_Connector, IDownloadFulfillmentsByDateRange).DownloadFulfillmentsByDateRange(StartDate, EndDate, FulfillmentsBasename)
                CreateMappingXslt(m_Connector.State.Template, "fulfillment", m_Connector.State.TempDirectory, "fulfillment_mapping.xslt")
                TransformAndAggregate("fulfillment", "Shipments", "Shipment", "", FulfillmentsBasename)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges converted order files into &lt;OutputBasename&gt;-acctivate.xml, appending to an
    ''' existing file and skipping duplicate WebOrderNumber values.
    ''' </summary>
    Private Sub AggregateOrders(ByVal Template As ShoppingCartTemplate, _
                                ByVal TempDirectory As String, _
                                ByVal InputBasename As String, _
                                ByVal OutputBasename As String)

        ' Create the envelope.
        Dim AggregateOrdersFilepath = TempDirectory & "\" & OutputBasename & "-acctivate.xml"
        Dim AggregatedOrdersDoc As XmlDocument = OpenOrdersDocument(AggregateOrdersFilepath)
        Dim XPath As XPath.XPathNavigator = AggregatedOrdersDoc.CreateNavigator()

        ' If more than one template is being partially updated, download each template then aggregate the partial orders
        ' into a single orders.xml and orders-1.xml before uploading, so that only a single shipment.dll and shipment.xml are created
        ' for each site, and only one call is made to the web store to retreive tracking numbers.
        Dim i As Integer = 1
        Dim j As Integer = 0
        Do
            Dim OrdersFileBasename = InputBasename & "-" & i & If(j > 0, "-partial-" & j, "") & "-acctivate"

            If IO.File.Exists(TempDirectory & "\" & OrdersFileBasename & ".xml") Then
                Using SourceReader As XmlReader = XmlReader.Create(TempDirectory & "\" & OrdersFileBasename & ".xml")
                    AddOrders(SourceReader, AggregatedOrdersDoc, XPath)
                End Using
                If j = 0 Then
                    i += 1
                Else
                    j += 1
                End If
            ElseIf j = 0 Then
                j = 1
            Else
                If j = 1 Then
                    Exit Do
                End If
                i += 1
                j = 0
            End If
        Loop

        ' Store the transformed order.
        Using Writer = New XmlTextWriter(AggregateOrdersFilepath, System.Text.Encoding.UTF8)
            AggregatedOrdersDoc.WriteTo(Writer)
        End Using
    End Sub

    ''' <summary>
    ''' Walks the raw downloaded files with the same numbering scan as AggregateOrders, converting
    ''' each one through the store XSLT into its -acctivate file, and then merges the results.
    ''' </summary>
    Private Sub TransformAndAggregateOrders(ByVal Template As ShoppingCartTemplate, _
                                ByVal TempDirectory As String, _
                                ByVal InputBasename As String, _
                                ByVal OutputBasename As String)

        ' If more than one template is being partially updated, download each template then aggregate the partial orders
        ' into a single orders.xml and orders-1.xml before uploading, so that only a single shipment.dll and shipment.xml are created
        ' for each site, and only one call is made to the web store to retreive tracking numbers.
        Dim i As Integer = 1
        Dim j As Integer = 0
        Do
            Dim TempFileBasename As String = InputBasename & "-" & i & If(j > 0, "-partial-" & j, "")

            If IO.File.Exists(TempDirectory & "\" & TempFileBasename & ".xml") Then
                ' Transform the file from the shopping cart to ACCTivate format.
                TransformOrdersToACCTivate(m_Connector.State, TempFileBasename, True)

                If j = 0 Then
                    i += 1
                Else
                    j += 1
                End If
            ElseIf j = 0 Then
                j = 1
            Else
                If j = 1 Then
                    Exit Do
                End If
                i += 1
                j = 0
            End If
        Loop

        AggregateOrders(Template, _
                        TempDirectory, _
                        InputBasename, OutputBasename)
    End Sub

    ''' <summary>
    ''' Depends only on the template and m_Timestamp, so download, import and export of one template
    ''' all use the same directory.
    ''' </summary>
    Private Function GetTempDirectory(ByVal Template As ShoppingCartTemplate) As String
        Return Template.GenerateTempDirectory(m_Timestamp)
    End Function

    ''' <summary>
    ''' The connector's own converter wins; otherwise the template's LocalCulture option chooses the
    ''' local or the mixed default converter.
    ''' </summary>
    Protected Function GetConverter(ByVal Template As ShoppingCartTemplate) As IConvert
        If TypeOf m_Connector Is IConvert Then
            Return DirectCast(m_Connector, IConvert)
        ElseIf CBoolean(Template.GetOption("Source", "LocalCulture"), False, False) Then
            Return Common.DefaultLocalConverter
        Else
            Return Common.DefaultMixedConverter
        End If
    End Function

    ''' <summary>
    ''' Returns False when the processor reports cancellation or throws; the exception is logged
    ''' through HandleException. The processor is stored in a field while it runs so Cancel can
    ''' reach it.
    ''' </summary>
    Private Function ImportCustomers(ByVal Session As Session, ByVal ProgressTracker As ProgressTracker, ByVal TemplateState As TemplateState, ByVal Reimport As Boolean, ByVal WriteToDb As Boolean) As Boolean
        Dim Cancelled As Boolean
        Using Section = Log.Context.OpenSubdocumentSection("customer")
        Try
            m_ProcessCustomersFromXML = New ProcessCustomersFromXML(Session, TemplateState.Template, m_SyncState, Me.Log, GetConverter(TemplateState.Template))
            ProgressTracker.Subprogress = m_ProcessCustomersFromXML.ProgressTracker
            Cancelled = Not m_ProcessCustomersFromXML.ProcessXMLFile(TemplateState.Customers, WriteToDb)
        Catch Ex As Exception
            Cancelled = True
            HandleException(Ex)
        Finally
            m_ProcessCustomersFromXML = Nothing
        End Try
        End Using

        Return Not Cancelled
    End Function

    ''' <summary>
    ''' SkipOrdersWithWarnings is read from the company options only for "web" documents. Per-order
    ''' rollback on warnings is requested only when no single outer transaction is active. Orders
    ''' come from the downloaded state or, failing that, from the preloaded recordset; with neither,
    ''' nothing runs and True is returned.
    ''' </summary>
    Private Function ImportOrders(ByVal Session As Session, ByVal ProgressTracker As ProgressTracker, ByVal TemplateState As TemplateState, ByVal Reimport As Boolean, ByVal WriteToDb As Boolean) As Boolean
        Dim Cancelled As Boolean
        Dim SkipOrdersWithWarnings As Boolean
        Using Section = Log.Context.OpenSubdocumentSection("order")
        Try
            If LCase(TemplateState.Template.DocumentID) = "web" Then
                SkipOrdersWithWarnings = Session.Company.GetOptionBool("ShoppingCart", "SkipOrdersWithWarnings")
            End If
            m_ProcessOrdersFromXML = New ProcessOrdersFromXML(Session, TemplateState.Template, m_SyncState, Me.Log, GetConverter(TemplateState.Template))
            ProgressTracker.Subprogress = m_ProcessOrdersFromXML.ProgressTracker
            If TemplateState.Orders IsNot Nothing Then
                Cancelled = Not m_ProcessOrdersFromXML.ProcessXMLFile(TemplateState.Orders, WriteToDb, SkipOrdersWithWarnings, Not m_OneGiantTransaction AndAlso RollbackOnWarnings, Reimport, DecryptCCNumbers)
            Else
                If m_Recordset IsNot Nothing Then
                    Cancelled = Not m_ProcessOrdersFromXML.ProcessOrdersFromRS(Me, m_Recordset, WriteToDb, SkipOrdersWithWarnings, Not m_OneGiantTransaction AndAlso RollbackOnWarnings, Reimport, m_RecordsetUtilities)
                End If
            End If
        Catch Ex As Exception
            Cancelled = True
            HandleException(Ex)
        Finally
            m_ProcessOrdersFromXML = Nothing
        End Try
        End Using

        Return Not Cancelled
    End Function

    ''' <summary>
    ''' Customers are imported before orders and orders are skipped if the customer step failed. The
    ''' connector is opened first so the converter and card-number decryption are available, and it
    ''' is closed in the Finally block. A failure with no new errors while the run is cancelled is
    ''' turned into an ACCTivateCancelException; new errors or, under the rollback flag, new
    ''' warnings are noted and the method returns False.
    ''' </summary>
    Private Function ImportTemplate(ByVal Session As Session, ByVal ProgressTracker As ProgressTracker, ByVal TemplateState As TemplateState, ByVal Reimport As Boolean, ByVal WriteToDb As Boolean) As Boolean

        ' Determine if customers and orders should be imported.
        Dim HasCustomers As Boolean = (TemplateState.Customers IsNot Nothing)
        Dim HasOrders As Boolean = (TemplateState.Orders IsNot Nothing) OrElse m_Recordset IsNot Nothing

        ' Figure out the progress position and count.
        Dim ErrorCount As Integer = m_Log.Errors.Count
        Dim WarningCount As Integer = m_Log.Warnings.Count
        Dim ProgressTotal As Integer = If(HasCustomers, 1, 0) + If(HasOrders, 1, 0)

        Dim Cancelled As Boolean
        OpenConnector(Session, TemplateState.Template, GetTempDirectory(TemplateState.Template))
        Try
            If HasCustomers Then
                ProgressTracker.SetProgress("Customers", 0, ProgressTotal, Nothing)
                Cancelled = Not ImportCustomers(Session, ProgressTracker, TemplateState, Reimport, WriteToDb)
            End If
            If Not Cancelled AndAlso HasOrders Then
                ProgressTracker.SetProgress("Orders", ProgressTracker.Position + 1, ProgressTotal, Nothing)
                Cancelled = Not ImportOrders(Session, ProgressTracker, TemplateState, Reimport, WriteToDb)
            End If
        Finally
            If Not m_Connector Is Nothing Then
                m_Connector.Close()
                m_Connector = Nothing
            End If
        End Try

        If Cancelled Then
            If Log.Errors.Count = ErrorCount AndAlso Canceled Then
                Log.LogNote("Operation was cancelled by the user.", Log.EntryType.ErrorNote, False, Nothing, False)
                ProgressTracker.SetProgress("Cancelled", ProgressTotal, ProgressTotal, Nothing)
                Throw New ACCTivateCancelException("Operation was cancelled by the user.")
            ElseIf Log.Errors.Count <> ErrorCount Then
                Log.LogNote("Exception encountered.", Log.EntryType.ErrorNote, False, Nothing, False)
                ProgressTracker.SetProgress("Exception encountered", ProgressTotal, ProgressTotal, Nothing)
            ElseIf RollbackOnWarnings AndAlso Log.Warnings.Count <> WarningCount Then
                Log.LogNote("Warning encountered.", Log.EntryType.ErrorNote, False, Nothing, False)
                ProgressTracker.SetProgress("Warning encountered", ProgressTotal, ProgressTotal, Nothing)
            End If
        Else
            ProgressTracker.SetProgress("Import Complete", ProgressTotal, ProgressTotal, Nothing)
        End If

        ' Return whether there were any errors.
        Return Not Cancelled
    End Function

    ''' <summary>
    ''' Reopens the connector in the same temp directory and runs each upload the template enables
    ''' and the connector supports: inventory, shipments, order acknowledgments (enabled by
    ''' connector support alone) and status changes. Cancellation is checked after each upload. The
    ''' Finally blocks detach the progress object, archive and delete the temp directory and close
    ''' the connector.
    ''' </summary>
    Private Sub ExportTemplate(ByVal Session As Session, ByVal ProgressTracker As ProgressTracker, ByVal TemplateState As TemplateState)
        Dim SessionDirectory As String = ""
        Dim LogDirectory As String = ""
        Try
            ProgressTracker.SetProgress("", -1, 0, Nothing)

            ' Create the temporary directory.
            SessionDirectory = GetTempDirectory(TemplateState.Template)
            If Not IO.Directory.Exists(SessionDirectory) Then
                MkDir(SessionDirectory)
            End If
            If TemplateState.Template.WriteLog Then
                If Not IO.Directory.Exists(SessionDirectory & "\Protocol") Then MkDir(SessionDirectory & "\Protocol")
            End If

            LogDirectory = m_LogDirectory & "\" & StripReservedCharsFromFilename(TemplateState.Template.TemplateID)
            If TemplateState.Template.WriteLog Then
                If Not IO.Directory.Exists(LogDirectory) Then MkDir(LogDirectory)
            End If

            OpenConnector(Session, TemplateState.Template, SessionDirectory)
            Try

                ' Perform all exports.
                Dim ExportingInventory As Boolean = CBoolean(TemplateState.Template.GetOption("Inventory", "ExportInventory"), False, False) AndAlso ConnectorImplementsInterface(GetType(IUploadInventory))
                Dim ExportingShipments As Boolean = CBoolean(TemplateState.Template.GetOption("Shipment", "ExportShipments"), False, False) AndAlso ConnectorImplementsInterface(GetType(IUploadShipments))
                Dim ExportingAcknowledgments As Boolean = ConnectorImplementsInterface(GetType(IUploadOrderAcknowledgments))
                Dim ExportingStatusChanges As Boolean = CBoolean(TemplateState.Template.GetOption("Order", "ExportStatusChanges"), False, False) AndAlso ConnectorImplementsInterface(GetType(IUploadOrderStatusChanges))

                If ExportingInventory Then
                    Using D As IDisposable = Log.Context.OpenSubdocumentSection("inventory")
                        ' Upload inventory.
                        ProgressTracker.SetProgress("Exporting Inventory", -1, 0, New ProgressTracker())
                        Dim Availability As DataTable = GetProductAvailability(Session, TemplateState.Template)
                        ' The subprogress tracker is attached to the connector state only for the
                        ' duration of each upload and detached again afterwards.
                        m_State.SetProgressObj(ProgressTracker.Subprogress)
                        DirectCast(m_Connector, IUploadInventory).UploadInventory(Availability)
                        m_State.SetProgressObj(Nothing)

                        If Canceled Then
                            Log.LogNote("Operation canceled by user.", Log.EntryType.ErrorNote, False, Nothing, False)
                            Throw New ACCTivateCancelException("Export did not complete.")
                        End If
                    End Using
                End If

                If ExportingShipments Then
                    Using D As IDisposable = Log.Context.OpenSubdocumentSection("shipment")
                        ' Upload shipments.
                        ProgressTracker.SetProgress("Exporting Shipments", -1, 0, New ProgressTracker())

                        ' Import any packages in the MRU queue.
                        Dim SWSync As New ShippingWorkstationSync(User, Nothing)
                        ' Runs before TrackingNumbers is built, so anything it imports is already
                        ' in the database when the shipments are collected.
                        SWSync.ImportPackages("", False)

                        Dim NewFollowupCases As TrackingNumbers = New TrackingNumbers(Session, TemplateState.Template)
                        m_State.SetProgressObj(ProgressTracker.Subprogress)
                        DirectCast(m_Connector, IUploadShipments).UploadShipments(NewFollowupCases)
                        m_State.SetProgressObj(Nothing)

                        If Canceled Then
                            Log.LogNote("Operation canceled by user.", Log.EntryType.ErrorNote, False, Nothing, False)
                            Throw New ACCTivateCancelException("Export did not complete.")
                        End If
                    End Using
                End If

                If ExportingAcknowledgments Then
                    Using D As IDisposable = Log.Context.OpenSubdocumentSection("order")
                        ' Upload order acknowledgments.
                        ProgressTracker.SetProgress("Exporting Order Acknowledgements", -1, 0, New ProgressTracker())
                        Dim OrderAcknowledgments As New OrderAcknowledgments(Session, TemplateState.Template)
                        m_State.SetProgressObj(ProgressTracker.Subprogress)
                        DirectCast(m_Connector, IUploadOrderAcknowledgments).UploadOrderAcknowledgments(OrderAcknowledgments)
                        m_State.SetProgressObj(Nothing)

                        If Canceled Then
                            Log.LogNote("Operation canceled by user.", Log.EntryType.ErrorNote, False, Nothing, False)
                            Throw New ACCTivateCancelException("Export did not complete.")
                        End If
                    End Using
                End If

                If ExportingStatusChanges Then
                    Using D As IDisposable = Log.Context.OpenSubdocumentSection("order")
                        ' Upload order status changes.
                        ProgressTracker.SetProgress("Exporting Order Status Changes", -1, 0, New ProgressTracker())
                        Dim Status As New OrderStatusChanges(Session, TemplateState.Template)
                        m_State.SetProgressObj(ProgressTracker.Subprogress)
                        DirectCast(m_Connector, IUploadOrderStatusChanges).UploadOrderStatusChanges(Status)
                        m_State.SetProgressObj(Nothing)

                        If Canceled Then
                            Log.LogNote("Operation canceled by user.", Log.EntryType.ErrorNote, False, Nothing, False)
                            Throw New ACCTivateCancelException("Export did not complete.")
                        End If
                    End Using
                End If

                ' Log.Errors spans the whole run, so an error in any earlier template also stops
                ' this save. Template.Update also persists the inventory LastTransactionDate that
                ' GetProductAvailability stored on the template.
                If m_WriteToDb AndAlso Log.Errors.Count = 0 Then
                    ' Only update the last synchronization if the there were no errors.
                    TemplateState.Template.SetOption("Sync", "LastSyncDate", ShoppingCartTemplate.FormatOptionDate(Now))

                    ' Save the template.
                    TemplateState.Template.Update(Session)
                End If
            Finally
                m_State.SetProgressObj(Nothing)
            End Try

            ' Update the screen with the current position.
            ProgressTracker.SetProgress("", 100, 100, Nothing)
        Catch ex As ACCTivateCancelException
            Log.LogNote("Operation canceled by user.", Log.EntryType.ErrorNote, False, Nothing, False)
            Throw
        Finally
            ' Delete the files in the temp directory.
            If SessionDirectory <> "" AndAlso DirExists(SessionDirectory) Then
                If TemplateState.Template.WriteLog Then
                    If LogDirectory <> "" AndAlso DirExists(LogDirectory) Then
                        CopyFiles(SessionDirectory, LogDirectory, True, False)
                    End If
                End If
                m_Connector.State.DeleteTempDirectory()
            End If

            ' Shut down the connector class.
            If Not m_Connector Is Nothing Then
                ' Close the connector class if it is open.
                m_Connector.Close()
                m_Connector = Nothing
            End If
        End Try
    End Sub

    ' Cancel the synchronization process.  There is a top level cancel point in the main loop in sync process.
    Public Overrides Sub Cancel()
        ' Each field is copied into a local before the test so the worker clearing it in a Finally
        ' block between the check and the call cannot cause a null reference.
        MyBase.Cancel()

        ' Stop the processing of orders and customers.
        Dim OrderProcessor = m_ProcessOrdersFromXML
        If Not OrderProcessor Is Nothing Then OrderProcessor.Cancel()
        Dim CustomerProcessor = m_ProcessCustomersFromXML
        If Not CustomerProcessor Is Nothing Then CustomerProcessor.Cancel()

        ' Stop the connector from downloading if that hasn't completed yet.
        Dim Connector = m_Connector
        If Not Connector Is Nothing Then Connector.Cancel()
    End Sub

    ''' <summary>
    ''' COM-facing name for Cancel.
    ''' </summary>
    Public Sub CancelImport() Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.CancelImport
        Cancel()
    End Sub

    ''' <summary>
    ''' This and the following members just forward to the base class so they can also implement
    ''' IWebShoppingCartSync for COM clients.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Running() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.Running
        Get
            Return MyBase.Running
        End Get
    End Property

    Public Overloads ReadOnly Property ImportComplete() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.ImportComplete
        Get
            ' False before any run and after validation-only runs.
            Return m_SyncState IsNot Nothing AndAlso m_SyncState.ImportComplete
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property ProgressMessage() As String Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.ProgressMessage
        Get
            Return MyBase.ProgressMessage
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property ProgressPercent() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.ProgressPercent
        Get
            Return MyBase.ProgressPercent
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property LogRowCount() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.LogRowCount
        Get
            Return MyBase.LogRowCount
        End Get
    End Property

    Public Overloads Overrides Sub GetLogRow(ByVal RowIndex As Integer, ByRef Time As Date, ByRef Line As String, ByRef Note As String, ByRef Type As Integer, ByRef Ex As System.Exception) Implements IWebShoppingCartSync.GetLogRow
        MyBase.GetLogRow(RowIndex, Time, Line, Note, Type, Ex)
    End Sub

    Public Overloads Overrides Function GetLogRowValue(ByVal RowIndex As Integer, ByVal ColumnName As String) As Object Implements IWebShoppingCartSync.GetLogRowValue
        Return MyBase.GetLogRowValue(RowIndex, ColumnName)
    End Function

    Private Function GetXPaths_ComInterop(ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset) As ArrayList Implements ACCTivateApp.ACCTivateAppInterfaces.IWebShoppingCartSync.GetXPaths
        Return GetXPaths(SubdocumentID, SchemaXmlFilepath, rsNamespaces)
    End Function

    ''' <summary>
    ''' Records "/" plus the joined path once; the dictionary removes duplicates while the list
    ''' keeps first-seen order.
    ''' </summary>
    Private Shared Sub AddXPath(ByVal Path As List(Of String), ByVal Hash As Dictionary(Of String, Boolean), ByVal XPaths As ArrayList)
        Dim XPath = "/" & Join(Path.ToArray, "/")
        If Not Hash.ContainsKey(XPath) Then
            Hash.Add(XPath, False)
            XPaths.Add(XPath)
        End If
    End Sub

    ''' <summary>
    ''' The default schema namespace is always first, followed by every other namespace URI met
    ''' while reading, each once, in document order.
    ''' </summary>
    Public Shared Function GetNamespaces(ByVal SchemaXmlFilepath As String) As ArrayList
        Dim Namespaces As New ArrayList
        Dim Hash As New Dictionary(Of String, Boolean)

        ' Add the namespace of the default ACCTivate tags.
        Namespaces.Add("http://www.acctivate.com/xmlschema/")
        Hash.Add(CStr(Namespaces(Namespaces.Count - 1)), True)

        ' Create an XPath reader in memory so we don't have to worry about the file being open.
        Using XmlReader As XmlReader = XmlRpc.NewXmlReader(SchemaXmlFilepath)
            Do While XmlReader.Read()
                If XmlReader.NamespaceURI <> "" AndAlso Not Hash.ContainsKey(XmlReader.NamespaceURI) Then
                    Namespaces.Add(XmlReader.NamespaceURI)
                    Hash.Add(CStr(Namespaces(Namespaces.Count - 1)), True)
                End If
            Loop
        End Using

        ' Compile into an array.
        Return Namespaces
    End Function

    ''' <summary>
    ''' The default namespace gets no prefix. Any other URI is looked up for this subdocument in a
    ''' clone, so the caller's recordset keeps its filter and position, and comes back as "prefix:";
    ''' an unknown URI also gets "". For example, an element whose namespace is mapped to ns1
    ''' becomes "ns1:Order".
    ''' </summary>
    Private Shared Function GetNamespacePrefix(ByVal SubdocumentID As String, ByVal rsNamespaces As ADODB.Recordset, ByVal URI As String, ByVal DefaultURI As String) As String
        If URI = DefaultURI Then
            ' Don't use the prefix for the default namespace.
            Return ""
        Else
            Dim Localrs As ADODB.Recordset = rsNamespaces.Clone(ADODB.LockTypeEnum.adLockUnspecified)
            Localrs.Filter = "SubdocumentID = '" & PrepLIKEString(SubdocumentID) & "' AND URI = '" & PrepLIKEString(URI) & "'"
            If Localrs.RecordCount > 0 Then
                Return Localrs.Fields("Prefix").Value & ":"
            Else
                ' All the namespaces encountered during reading the orders should already have been
                ' read by GetNamespaces() and appended to the list. However, ACCTivate requires that the default
                ' namespace be explicitly specified with an "a:" prefix in the order.
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds every distinct element path in a sample XML file by keeping a stack of prefixed
    ''' names: a start tag pushes and records the path, an empty element is popped at once so its
    ''' siblings are not nested under it, and an end tag pops. For example
    ''' &lt;Root&gt;&lt;Item/&gt;&lt;Item&gt;&lt;Name/&gt;&lt;/Item&gt;&lt;/Root&gt; yields /Root,
    ''' /Root/Item and /Root/Item/Name. Fragment conformance allows more than one top-level element.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared Function GetXPaths(ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset) As ArrayList
        Dim XPaths As New ArrayList()
        Dim Hash As New Dictionary(Of String, Boolean)

        Dim Path As New List(Of String)
        Dim XPath As String
        Dim DefaultNamespace As String = ""

        Dim XmlReaderSettings As New XmlReaderSettings()
        XmlReaderSettings.ConformanceLevel = ConformanceLevel.Fragment

        ' Create an XPath reader in memory so we don't have to worry about the file being open.
        Using XmlReader As XmlReader = XmlReader.Create(SchemaXmlFilepath, XmlReaderSettings)
            Do While XmlReader.Read()
                Select Case XmlReader.NodeType
                    Case XmlNodeType.Element
                        ' Add the element to the path.
                        DefaultNamespace = XmlReader.NamespaceURI
                        Path.Add(GetNamespacePrefix(SubdocumentID, rsNamespaces, XmlReader.NamespaceURI, "") & XmlReader.LocalName)
                        AddXPath(Path, Hash, XPaths)

                        ' Remove the element if it is empty so that siblings aren't confused with children.
                        If XmlReader.IsEmptyElement Then
                            Path.RemoveAt(Path.Count - 1)
                        End If

                    Case XmlNodeType.Attribute
                        ' Add the attribute.
                        Path.Add("@" & GetNamespacePrefix(SubdocumentID, rsNamespaces, XmlReader.NamespaceURI, DefaultNamespace) & XmlReader.LocalName)
                        AddXPath(Path, Hash, XPaths)
                        Path.RemoveAt(Path.Count - 1)

                        ' Add findings by attribute value.
                        If XmlReader.Value <> "" Then
                            XPath = Path.Item(Path.Count - 1)
                            Path.RemoveAt(Path.Count - 1)
                            Path.Add(XPath & "[@" & GetNamespacePrefix(SubdocumentID, rsNamespaces, XmlReader.NamespaceURI, DefaultNamespace) & XmlReader.LocalName & "='" & WebserviceUtilities.EscapeHTML(XmlReader.Value) & "'")
                            AddXPath(Path, Hash, XPaths)
                            Path.RemoveAt(Path.Count - 1)
                            Path.Add(XPath)
                        End If

                    Case XmlNodeType.EndElement
                        Path.RemoveAt(Path.Count - 1)

                End Select
            Loop
        End Using

        ' Compile into an array.
        Return XPaths
    End Function

    ''' <summary>
    ''' Adds a row to the caller's recordset, through an ADO clone that shares its records, for each
    ''' namespace in the file not yet listed for this subdocument. The default namespace takes "a"
    ''' when that prefix is free; every other namespace takes the next free "nsN". The counter keeps
    ''' rising across namespaces, so with a and ns1 already in use a new namespace gets ns2. No
    ''' Update call is made here.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared Sub UpdateNamespaces(ByVal Session As Session, ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset)
        Dim Namespaces As ArrayList = GetNamespaces(SchemaXmlFilepath)
        Dim Localrs_SubdocumentNamespaces As ADODB.Recordset = rsNamespaces.Clone(ADODB.LockTypeEnum.adLockUnspecified)
        Dim Localrs_AllNamespaces As ADODB.Recordset = rsNamespaces.Clone(ADODB.LockTypeEnum.adLockUnspecified)
        Dim Prefix As String = ""
        Dim Number As Integer

        For Each Namespace_ As String In Namespaces
            ' Find out if the namespace is in the document already.
            Localrs_SubdocumentNamespaces.Filter = "SubdocumentID = '" & PrepLIKEString(SubdocumentID) & "' AND URI='" & PrepLIKEString(Namespace_) & "'"
            If Localrs_SubdocumentNamespaces.RecordCount = 0 Then
                ' The namespace is not in the document already, so add it.

                ' Calculate a prefix.
                ' The first namespace to be added is assumed to be the default ACCTivate namespace.
                ' Skip any prefixes that are already in use.
                Do
                    If Namespace_ = "http://www.acctivate.com/xmlschema/" And Prefix = "" Then
                        Prefix = "a"
                    Else
                        Number += 1
                        Prefix = "ns" & Number
                    End If
                    Localrs_AllNamespaces.Filter = "SubdocumentID = '" & PrepLIKEString(SubdocumentID) & "' AND Prefix='" & PrepLIKEString(Prefix) & "'"
                Loop While Localrs_AllNamespaces.RecordCount > 0

                ' Add the new namespace prefix.
                Localrs_SubdocumentNamespaces.AddNew()
                Localrs_SubdocumentNamespaces.Fields("SubdocumentID").Value = SubdocumentID
                Localrs_SubdocumentNamespaces.Fields("Source").Value = 0
                Localrs_SubdocumentNamespaces.Fields("Prefix").Value = Prefix
                Localrs_SubdocumentNamespaces.Fields("URI").Value = Namespace_
            End If
        Next
    End Sub

    ''' <summary>
    ''' COM entry point: a session that is not a Session is rejected with a generic exception, and
    ''' any failure in the shared method is written to the error log before being rethrown.
    ''' </summary>
    <CLSCompliant(False)> _
    Private Sub UpdateNamespaces(ByVal Session As ISession, ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset) Implements IWebShoppingCartSync.UpdateNamespaces
        Dim OurSession As Session = Nothing
        Try
            OurSession = DirectCast(Session, Session)
        Catch Ex As Exception
            Throw New System.Exception("UpdateNamespaces_ComInterop couldn't convert Session into a Session object")
        End Try
        Try
            UpdateNamespaces(OurSession, SubdocumentID, SchemaXmlFilepath, rsNamespaces)
        Catch Ex As Exception
            ErrorLog.MsgLog(OurSession.User, "An exception was encountered while updating namespaces: " & Ex.ToString, Nothing, "")
            PreserveStackTrace(Ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For each schema path, Match is every step but the last and Select is the last step; a
    ''' single-step path uses Match "/Root" and Select ".". When neither the full path with "." nor
    ''' the Match/Select pair is already mapped, a source field is added. For
    ''' "/Envelope/Orders/Order/Total" the name tried is "Total", then Total1, Total2 and so on
    ''' until one is unused, and the row stores the full path as Match with "." as Select, active.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared Sub UpdateSourceValues(ByVal Session As Session, ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset, ByVal rsSourceFields As ADODB.Recordset)
        Dim XPaths As ArrayList = GetXPaths(SubdocumentID, SchemaXmlFilepath, rsNamespaces)

        Dim XPath_Components As String()
        Dim Match As String
        Dim [Select] As String
        Dim i As Integer
        Dim SB As System.Text.StringBuilder
        Dim SourceField As String
        Dim Localrs_Source_Match As ADODB.Recordset = rsSourceFields.Clone(ADODB.LockTypeEnum.adLockUnspecified)
        Dim Localrs_Source_Field As ADODB.Recordset = rsSourceFields.Clone(ADODB.LockTypeEnum.adLockUnspecified)

        For Each XPath_Value As String In XPaths
            ' Look to see if this source is in the mapping file as a ".".
            XPath_Components = SplitXPath(XPath_Value)
            SB = New System.Text.StringBuilder
            For i = 0 To UBound(XPath_Components) - 1
                SB.Append("/")
                SB.Append(XPath_Components(i))
            Next i
            Match = SB.ToString
            [Select] = XPath_Components(UBound(XPath_Components))
            If Match = "" Then
                Match = "/" & [Select]
                [Select] = "."
            End If

            Localrs_Source_Match.Filter = "SubdocumentID = '" & PrepLIKEString(SubdocumentID) & "' AND Match = '" & PrepLIKEString(XPath_Value) & "' AND Select = '.'"
            If Localrs_Source_Match.RecordCount = 0 Then
                Localrs_Source_Match.Filter = "SubdocumentID = '" & PrepLIKEString(SubdocumentID) & "' AND Match = '" & PrepLIKEString(Match) & "' AND Select = '" & PrepLIKEString([Select]) & "'"
            End If
            If Localrs_Source_Match.RecordCount = 0 Then
                ' The XPath is not mapped to a source field. Try to see if the attribute field already exists.
                i = 0
                Do
                    ' Calculate a new name for the attribute field.
                    If i = 0 Then
                        If [Select] <> "." Then
                            SourceField = [Select]
                        Else
                            SourceField = Mid(Match, 2)
                        End If
                    Else
                        SourceField = [Select] & i
                    End If
                    i += 1

                    ' Find a new name for the field that isn't already taken.
                    Localrs_Source_Field.Filter = "SubdocumentID = '" & PrepLIKEString(SubdocumentID) & "' AND Name = '" & PrepLIKEString(SourceField) & "'"
                Loop While Localrs_Source_Field.RecordCount > 0

                ' Add source values for the new field.
                Localrs_Source_Match.AddNew()
                Localrs_Source_Match.Fields("Source").Value = 0
                Localrs_Source_Match.Fields("SubdocumentID").Value = SubdocumentID
                Localrs_Source_Match.Fields("Name").Value = SourceField
                Localrs_Source_Match.Fields("Match").Value = Match & If([Select] <> ".", "/" & [Select], "")
                Localrs_Source_Match.Fields("Select").Value = "."
                Localrs_Source_Match.Fields("Active").Value = True
            Else
                ' The XPath is already mapped into a source field.
            End If
        Next XPath_Value
    End Sub

    ''' <summary>
    ''' COM entry point with the same session check and error logging as UpdateNamespaces.
    ''' </summary>
    <CLSCompliant(False)> _
    Private Sub UpdateSourceValues(ByVal Session As ISession, ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset, ByVal rsSourceFields As ADODB.Recordset) Implements IWebShoppingCartSync.UpdateSourceValues
        Dim OurSession As Session = Nothing
        Try
            OurSession = DirectCast(Session, Session)
        Catch Ex As Exception
            Throw New System.Exception("UpdateSourceValues_ComInterop couldn't convert Session into a Session object")
        End Try
        Try
            UpdateSourceValues(DirectCast(Session, Session), SubdocumentID, SchemaXmlFilepath, rsNamespaces, rsSourceFields)
        Catch Ex As Exception
            ErrorLog.MsgLog(OurSession.User, "An exception was encountered while updating source values: " & Ex.ToString, Nothing, "")
            PreserveStackTrace(Ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' One row per template, SKU.
    ''' </summary>
    ''' <param name="Session"></param>
    ''' <param name="Template"></param>
    ''' <returns></returns>
    Public Shared Function GetProductAvailability(ByVal Session As Session, ByVal Template As ShoppingCartTemplate) As DataTable
        ' ExportByAlternateProductID picks which product column keys the export, and
        ' ExportQtyInStockingUnits picks stocking-unit or sales-unit availability for Quantity.
        Dim UseAlternateItemID = CBoolean(Template.GetOption("Inventory", "ExportByAlternateProductID"), False, False)
        Dim ExportQtyInStockingUnits = CBoolean(Template.GetOption("Inventory", "ExportQtyInStockingUnits"), False, False)

        ' Determine which product level to produce inventory reports for.
        Dim FieldName = If(UseAlternateItemID, "AlternateProductID", "ProductID")

        ' Get the last date inventory was exported to this template.
        Dim LastTransactionDate As Date? = Template.GetLastTransactionDate

        ' SKU is the store-specific alternate ID ('W' cross-reference linked to this template)
        ' when present, else the chosen product column. Rows with no SKU or no sales-unit
        ' availability are dropped, and only rows modified since the saved date are returned, or
        ' all rows when no date is saved or the row has none. FieldName is always one of two fixed
        ' column names.
        Dim SQL = "SELECT a.*, COALESCE(pa.AltProductID, a." & FieldName & ") AS SKU, a." & FieldName & " AS SKU2, COALESCE(" & If(ExportQtyInStockingUnits, "[Available]", "[AvailableInSalesUnits]") & ", 0) AS Quantity, LastTransactionDate" & _
                  " FROM ProductAvailabilityByTemplate a" & _
                  " LEFT JOIN tbImport i ON i.TemplateID = a.TemplateID" & _
                  " LEFT JOIN tbProductAlt pa ON pa.GUIDProduct = a.GUIDProduct AND pa.GUIDLink = i.GUIDTemplate AND pa.XrefType = 'W'" & _
                  " WHERE a.TemplateID = @TemplateID" & _
                        " AND COALESCE(pa.AltProductID, a." & FieldName & ", '') <> ''" & _
                        " AND NOT [AvailableInSalesUnits] IS NULL" & _
                        " AND (LastModifiedDate >= @LastModifiedDate OR @LastModifiedDate IS NULL OR LastModifiedDate IS NULL)" & _
                  " ORDER BY " & FieldName
        Dim Command As New SqlClient.SqlCommand(SQL)
        Command.Parameters.Add("@LastModifiedDate", SqlDbType.DateTime).Value = LastTransactionDate.ToAdo
        Command.Parameters.Add("@TemplateID", SqlDbType.NVarChar).Value = If(Template.TemplateID, "")
        ' CommandTimeout is in seconds.
        Command.CommandTimeout = 300

        Dim Table As DataTable = Session.Connections.ReturnDataTable(Command, "ProductAvailability", False)
        Dim Row As DataRow
        ' Advances the saved date to the newest LastTransactionDate in the result: with a saved
        ' date D and rows dated D+1 and D+3, D+3 is stored and the next export returns only rows
        ' modified from then on. With no newer row, the previous value is written back unchanged.
        For Each Row In Table.Rows
            ' Get the last transaction affecting the item availability.
            If Not IsDBNull(Row("LastTransactionDate")) Then
                If LastTransactionDate Is Nothing OrElse Row("LastTransactionDate") > LastTransactionDate.Value Then
                    LastTransactionDate = CType(Row("LastTransactionDate"), Date?)
                End If
            End If
        Next

        ' Update the LastTransactionDate unless no records were uploaded.
        Template.SetOption("Inventory", "LastTransactionDate", ShoppingCartTemplate.FormatOptionDate(LastTransactionDate))

        Return Table
    End Function

    ''' <summary>
    ''' Shared base names: connectors write &lt;base&gt;.xml or &lt;base&gt;-partial-N.xml, and the
    ''' conversion chain produces &lt;base&gt;-acctivate.xml, such as orders-acctivate.xml.
    ''' </summary>
    Friend Const OrdersBasename As String = "orders"
    Friend Const CustomersBasename As String = "customers"
    Friend Const ShipmentsBasename As String = "shipments"
    Friend Const FulfillmentsBasename As String = "fulfillments"

End Class
End Namespace
