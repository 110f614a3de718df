' Exposes a COM-visible factory and error hub so an OLE client can create Acctivate objects and
' learn of .NET exceptions it could not otherwise catch. Each instance hooks the Windows Forms
' thread-exception event and the AppDomain unhandled-exception event in its constructor. The first
' instance also runs a one-time process setup of UI, TLS and skin defaults, and every instance
' joins a shared registry. Exceptions reach clients in two ways: the handlers re-raise them at
' once through UnhandledExceptionWasThrown, while UnhandledEvent copies them into every registered
' instance's bounded buffer, which clients poll with GetExceptions or GetLastException. Most other
' methods construct one object and return it behind its interface, some after reading an option or
' casting to a concrete type. Dispose detaches the handlers and leaves the registry; until then
' the shared list and the static events keep the instance reachable.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate
Imports IComInterop = ACCTivateApp.ACCTivateAppInterfaces.IComInterop
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.DataExchange.Import
Imports ACCTivateApp.ACCTivate.Documents
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' A wrapper that allows Acctivate objects to be accessed from .NET applications via OLE.
    ''' </summary>
    ''' <remarks>
    ''' Acctivate objects trigger events using .NET events. This wrapper makes the events 
    ''' accessible in Visual Basic 6 and other OLE languages by using an event-handler broker
    ''' whose purpose is to re-trigger the events as traditional OLE events. 
    ''' </remarks>
    <CLSCompliant(False), ComVisible(True)>
    <ClassInterface(ClassInterfaceType.None), ComSourceInterfaces(GetType(IComInteropEvents))>
    <Guid("8137FAC8-768E-3E57-AABD-C4A245092720"), ProgId("ACCTivateApp.ACCTivate.ComInterop")>
    Public Class ComInterop
        Implements IDisposable, IComInterop
        ''' <summary>
        ''' Shared across all instances, so the setup block in the constructor runs only for the
        ''' first instance in the AppDomain. It is set to True even when guarded steps failed, so
        ''' failed steps are not retried by later instances.
        ''' </summary>
        Private Shared Initialized As Boolean

#Region " Event Sources "
        '---------------------------------------------------------------------
        '- Create Event Source
        '- Exceptions are placed here for VB6 to display. If VB6 application calls the app 
        '- at any time, it will get all the exceptions that have occured up to that point.
        Private Shared Objects As New List(Of ComInterop)
        ''' <summary>
        ''' Per-instance buffer filled only by UnhandledEvent and emptied by GetExceptions or
        ''' GetLastException. Every access locks the shared Objects list rather than this list.
        ''' UnhandledEvent keeps it at no more than ten entries.
        ''' </summary>
        Private Exceptions As New List(Of System.Exception)

        ''' <summary>
        ''' Raised directly by the two handlers below, with the exception wrapped in
        ''' ComInteropException. Through ComSourceInterfaces it reaches OLE clients as a
        ''' connection-point event. Exceptions passed to UnhandledEvent do not raise it.
        ''' </summary>
        Public Event UnhandledExceptionWasThrown(ByVal ex As System.Exception) Implements ACCTivateApp.ACCTivateAppInterfaces.IComInterop.UnhandledExceptionWasThrown

        ''' <summary>
        ''' Handlers are attached per instance, so with two live instances each thread exception
        ''' raises the event on both. The instance is then added to Objects so that UnhandledEvent
        ''' can reach its buffer.
        ''' </summary>
        Public Sub New()
            ' Application.ThreadException fires only for exceptions the Windows Forms message loop
            ' catches, and only while the mode set below is CatchException.
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionHandler
            ' This AppDomain event fires for exceptions no code catches, on any thread. It cannot
            ' stop termination, so its handler only reports.
            AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
            If Not Initialized Then
                Try
                    ' SetUnhandledExceptionMode throws InvalidOperationException once the process
                    ' has created its first window. Each setup step has its own empty Catch so
                    ' that one failing step does not stop the later steps or the constructor.
                    System.Windows.Forms.Application.SetUnhandledExceptionMode(System.Windows.Forms.UnhandledExceptionMode.CatchException)
                Catch ex As Exception
                End Try
                Try
                    ' Enables visual styles for both the client and non-client areas of windows.
                    ' If this throws, the existing state stays in place.
                    System.Windows.Forms.Application.VisualStyleState = System.Windows.Forms.VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled
                Catch ex As Exception
                End Try
                Try
                    ' False selects GDI text rendering as the default for controls that support
                    ' both renderers. Like the exception-mode call, it throws once a window
                    ' exists.
                    System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
                Catch ex As Exception
                End Try
                Try
                    ' Adds TLS 1.0, 1.1 and 1.2 to the protocols already enabled, then clears SSL
                    ' 3. For example, a starting value of Ssl3 Or Tls becomes Tls Or Tls11 Or
                    ' Tls12. The setting is process-wide, so it applies to every connection made
                    ' through ServicePointManager, not only to objects from this class.
                    System.Net.ServicePointManager.SecurityProtocol = (System.Net.ServicePointManager.SecurityProtocol _
                        Or CType(System.Net.SecurityProtocolType.Tls Or
                                 System.Net.SecurityProtocolType.Tls11 Or
                                 System.Net.SecurityProtocolType.Tls12, System.Net.SecurityProtocolType)) _
                        And Not System.Net.SecurityProtocolType.Ssl3

                Catch ex As Exception
                End Try
                Try
                    ' The skin assembly is registered before the skin name is assigned because the
                    ' name is looked up among the registered skins.
                    DevExpress.Skins.SkinManager.Default.RegisterAssembly(GetType(DevExpress.UserSkins.Acctivate).Assembly)
                    DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Acctivate"
                Catch ex As Exception
                End Try
                Try
                    ' Sets the default font for DevExpress editors in the process, so it is in
                    ' place before forms from the library are built.
                    DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = New System.Drawing.Font("Segoe UI", 9)
                Catch ex As Exception
                End Try
                Initialized = True
            End If
            ' Locking the shared list is the same lock every buffer operation takes, so
            ' registering cannot interleave with UnhandledEvent walking the list.
            SyncLock Objects
                ' A newly constructed instance cannot already be listed, so the check only
                ' prevents double insertion. The list holds a strong reference that keeps this
                ' instance alive until Close removes it.
                If Not Objects.Contains(Me) Then
                    Objects.Add(Me)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Removes the instance from Objects so it stops collecting exceptions, and detaches the
        ''' handlers added in the constructor.
        ''' </summary>
        Private Sub Close()
            ' RemoveHandler with AddressOf on the same instance method matches the delegate added
            ' in the constructor. Without it, the static events would keep calling into a disposed
            ' instance and keep it alive.
            RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionHandler
            RemoveHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
            ' Removal takes the same lock as UnhandledEvent, so a concurrent broadcast either sees
            ' this instance fully registered or not at all.
            SyncLock Objects
                If Objects.Contains(Me) Then
                    Objects.Remove(Me)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Broadcasts one exception to the buffer of every registered instance, and each buffer
        ''' keeps the newest ten. For example, when a buffer holding ten exceptions receives an
        ''' eleventh, RemoveAt(0) drops the oldest and the count stays at ten. All buffers receive
        ''' the same exception object. UnhandledExceptionWasThrown is not raised here, so clients
        ''' see these exceptions only by polling.
        ''' </summary>
        Public Shared Sub UnhandledEvent(ByVal Ex As Exception)
            SyncLock Objects
                For Each O In Objects
                    If O.Exceptions.Count >= 10 Then
                        O.Exceptions.RemoveAt(0)
                    End If
                    O.Exceptions.Add(Ex)
                Next
            End SyncLock
        End Sub
        ''' <summary>
        ''' Reports a Windows Forms thread exception to COM subscribers only; nothing is added to
        ''' the buffer. The Try swallows anything a subscriber throws, so the handler never rethrows
        ''' into the message loop.
        ''' </summary>
        Private Sub ThreadExceptionHandler(Sender As Object, e As System.Threading.ThreadExceptionEventArgs)
            Try
                RaiseEvent UnhandledExceptionWasThrown(New ComInteropException(e.Exception))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Builds a text report, writes it to the Windows event log and the application log, then
        ''' raises the event. Every step is guarded so that reporting a fatal exception cannot
        ''' itself throw.
        ''' </summary>
        Private Sub UnhandledExceptionHandler(Sender As Object, e As System.UnhandledExceptionEventArgs)
            Try
                ' ExceptionObject is typed Object and can hold a thrown object that is not an
                ' Exception. In that case this conversion fails and the outer Catch skips all of
                ' the reporting.
                Dim Ex As Exception = e.ExceptionObject
                ' Placeholder {0} takes the line break, {1} the IsTerminating flag and {2} the
                ' stack text. The result is a header line, a line ending in True or False, and
                ' then the stack.
                Dim Msg As String = "Unhandled exception trapped.{0}Acctivate terminating:{1}{0}{2}".FormatWith(
                   vbCrLf, e.IsTerminating, Ex.SimpleStack())
                Try
                    ' Writes only when the Acctivate event source is already registered.
                    ' WriteEntry with an unregistered source tries to create that source, which
                    ' needs administrative rights.
                    If EventLog.SourceExists("Acctivate") Then EventLog.WriteEntry("Acctivate", Msg, EventLogEntryType.Error)
                Catch ex2 As Exception
                End Try
                Try
                    ' A failure to write the log is swallowed on its own, so the event below is
                    ' still raised.
                    MsgLog(Msg, Nothing, "")
                Catch ex3 As Exception
                End Try
                ' The exception is wrapped as on the thread-exception path, so subscribers receive
                ' the same ComInteropException type from both sources.
                RaiseEvent UnhandledExceptionWasThrown(New ComInteropException(DirectCast(e.ExceptionObject, Exception)))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Drains this instance's buffer. The exceptions are copied oldest first into a new list,
        ''' and the buffer is cleared under the same lock. An exception arriving at the same moment
        ''' therefore lands either in this result or in the next call, never in both and never in
        ''' neither. An empty buffer gives an empty list, not Nothing. Unlike GetLastException, the
        ''' exceptions are returned unwrapped.
        ''' </summary>
        Public Function GetExceptions() As List(Of Exception) Implements ACCTivateApp.ACCTivateAppInterfaces.IComInterop.GetExceptions
            Dim List As New List(Of Exception)
            SyncLock Objects
                List.AddRange(Exceptions)
                Me.Exceptions.Clear()
            End SyncLock
            Return List
        End Function

        ''' <summary>
        ''' Returns only the newest buffered exception, wrapped in ComInteropException, and discards
        ''' the older ones, so a later GetExceptions cannot return them. With an empty buffer it
        ''' returns Nothing.
        ''' </summary>
        Public Function GetLastException() As Exception Implements ACCTivateApp.ACCTivateAppInterfaces.IComInterop.GetLastException
            Dim Ex As Exception = Nothing
            SyncLock Objects
                If Exceptions.Count > 0 Then

                    Ex = Me.Exceptions(Me.Exceptions.Count - 1)
                End If
                ' Clear runs whether or not an exception was found, so every call leaves the
                ' buffer empty.
                Exceptions.Clear()
            End SyncLock
            ' Wrapping happens outside the lock because it touches only the captured exception.
            If Ex Is Nothing Then
                Return Nothing
            Else
                Return New ComInteropException(Ex)
            End If
        End Function
#End Region

#Region " Methods and Functions "
        ''' <summary>
        ''' Numbered names give each constructor form its own COM-callable method, because OLE
        ''' clients cannot choose among .NET overloads by signature. Each wrapper passes its
        ''' arguments straight through.
        ''' </summary>
        Public Function NewApplicationConfiguration() As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration
            Return New ApplicationConfiguration
        End Function
        Public Function NewApplicationConfiguration1(ByVal ACCTivatePath As String) As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration1
            Return New ApplicationConfiguration(ACCTivatePath)
        End Function
        Public Function NewApplicationConfiguration2(ByVal ApplicationName As String, ByVal ApplicationVersion As String) As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration2
            Return New ApplicationConfiguration(ApplicationName, ApplicationVersion)
        End Function
        Public Function NewApplicationConfiguration3(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String) As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration3
            Return New ApplicationConfiguration(ApplicationName, ApplicationVersion, ACCTivatePath)
        End Function
        Public Function NewApplicationConfiguration4(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean) As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration4
            Return New ApplicationConfiguration(ApplicationName, ApplicationVersion, ACCTivatePath, EnableConnectionPooling)
        End Function
        Public Function NewApplicationConfiguration5(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean, ByVal CommandLine As String) As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration5
            Return New ApplicationConfiguration(ApplicationName, ApplicationVersion, ACCTivatePath, EnableConnectionPooling, CommandLine)
        End Function
        Public Function NewApplicationConfiguration6(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean, ByVal CommandLine As String, ByVal AppPath As String) As IApplicationConfiguration Implements IComInterop.NewApplicationConfiguration6
            Return New ApplicationConfiguration(ApplicationName, ApplicationVersion, ACCTivatePath, EnableConnectionPooling, CommandLine, AppPath)
        End Function

        <CLSCompliant(False)>
        Public Function NewApplication1(ByVal ACCTivateConfig As IApplicationConfiguration) As ACCTivateAppInterfaces.IApplication Implements IComInterop.NewApplication1
            Return New Application(ACCTivateConfig)
        End Function
        <CLSCompliant(False)>
        Public Function NewApplication2(ByVal ACCTivateConfig As IApplicationConfiguration, ByVal AllocateApplicationLicense As ENAllocApplicationLicense) As ACCTivateAppInterfaces.IApplication Implements IComInterop.NewApplication2
            Return New Application(ACCTivateConfig, AllocateApplicationLicense)
        End Function
        ''' <summary>
        ''' VB6 can pass arrays only by reference, so the arrays are ByRef. They are handed to the
        ''' constructor as received.
        ''' </summary>
        <CLSCompliant(False)>
        Public Function NewWebShoppingCartSync(ByVal User As ACCTivateAppInterfaces.IUser, ByRef TemplateIDs() As String, ByRef Ranges() As String, ByRef Fields() As String, ByVal Reimport As Boolean) As IWebShoppingCartSync Implements IComInterop.NewWebShoppingCartSync
            Return New WebShoppingCartSync(User, TemplateIDs, Ranges, Fields, Reimport)
        End Function
        <CLSCompliant(False)>
        Public Function NewWebShoppingCartSync2(ByVal User As ACCTivateAppInterfaces.IUser, ByVal TemplateID As String, ByVal OrdersRS As ADODB.Recordset, ByVal RollbackOnWarnings As Boolean) As IWebShoppingCartSync Implements IComInterop.NewWebShoppingCartSync2
            Return New WebShoppingCartSync(User, TemplateID, OrdersRS, RollbackOnWarnings)
        End Function
        <CLSCompliant(False)>
        Public Function NewWebShoppingCartSync3(ByVal User As ACCTivateAppInterfaces.IUser, ByVal TemplateID As String) As IWebShoppingCartSync Implements IComInterop.NewWebShoppingCartSync3
            Return New WebShoppingCartSync(User, TemplateID)
        End Function
        <CLSCompliant(False)>
        Public Function NewWebShoppingCartSync4(ByVal User As ACCTivateAppInterfaces.IUser, ByVal Template As IShoppingCartTemplate) As IWebShoppingCartSync Implements IComInterop.NewWebShoppingCartSync4
            ' DirectCast requires the arguments to be the concrete User and ShoppingCartTemplate
            ' classes. Any other implementation of these interfaces raises InvalidCastException.
            Return New WebShoppingCartSync(DirectCast(User, User), DirectCast(Template, ShoppingCartTemplate))
        End Function
        <CLSCompliant(False)>
        Public Function NewCommon() As ACCTivateAppInterfaces.ICommon Implements IComInterop.NewCommon
            Return New Common
        End Function
        <CLSCompliant(False)>
        Public Function NewInventory() As ACCTivateAppInterfaces.IInventory Implements IComInterop.NewInventory
            Return New Inventory
        End Function
        <CLSCompliant(False)>
        Public Function NewPO() As ACCTivateAppInterfaces.IPO Implements IComInterop.NewPO
            Return New PO
        End Function
        ''' <summary>
        ''' Forwards to a Shared member of Common, so the setting is not tied to this instance.
        ''' </summary>
        Public Sub SetTestMode(ByVal Value As Boolean) Implements IComInterop.SetTestMode
            ACCTivate.Common.SetTestMode(Value)
        End Sub
        <CLSCompliant(False)>
        Public Function NewBackgroundInventoryPost(ByVal User As ACCTivateAppInterfaces.IUser) As ACCTivateAppInterfaces.IBackgroundInventoryPost Implements IComInterop.NewBackgroundInventoryPost
            Return New BackgroundInventoryPost(User)
        End Function
        Public Function NewBackgroundOrderChanges(ByVal User As ACCTivateAppInterfaces.IUser) As IBackgroundOrderChanges Implements IComInterop.NewBackgroundOrderChanges
            Return New BackgroundOrderChanges(User)
        End Function
        Public Function NewConnectorState(ByVal Session As ISession, ByVal Template As IShoppingCartTemplate, Optional ByVal TempDirectory As String = "", Optional ByVal Log As IDataExchangeLog = Nothing) As IConnectorState Implements IComInterop.NewConnectorState
            ' The optional parameters reach COM clients as optional arguments. The constructor's
            ' final argument is always Nothing when called through this method.
            Return New ConnectorState(Session, Template, TempDirectory, Log, Nothing)
        End Function
        <CLSCompliant(False)>
        Public Function NewImpExpColumns(ByVal Session As ISession) As IImpExpColumns Implements IComInterop.NewImpExpColumns
            Return New ImpExpColumns(Session)
        End Function
        <CLSCompliant(False)>
        Public Function NewImportDocument(ByVal Session As ISession, ByVal Mapping As IImportMapping) As IImportDocument Implements IComInterop.NewImportDocument
            Return New ImportDocument(Session, Mapping)
        End Function
        <CLSCompliant(False)>
        Public Function NewImportInventoryBalanceAdjustments(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As Date) As IImport Implements IComInterop.NewImportInventoryBalanceAdjustments
            ' The three inventory import factories share the same argument list, and each returns
            ' its concrete importer behind IImport.
            Return New ImportInventoryBalanceAdjustments(Import, WriteToDb, DefaultTransactionDate)
        End Function
        <CLSCompliant(False)>
        Public Function NewImportInventoryReceipts(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As Date) As IImport Implements IComInterop.NewImportInventoryReceipts
            Return New ImportInventoryReceipts(Import, WriteToDb, DefaultTransactionDate)
        End Function
        <CLSCompliant(False)>
        Public Function NewImportInventoryTransfers(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As Date) As IImport Implements IComInterop.NewImportInventoryTransfers
            Return New ImportInventoryTransfers(Import, WriteToDb, DefaultTransactionDate)
        End Function
        <CLSCompliant(False)>
        Public Function NewImportMapping(ByVal Session As ISession) As IImportMapping Implements IComInterop.NewImportMapping
            Return New ImportMapping(Session)
        End Function
        <CLSCompliant(False)>
        Public Function NewImportSourceFile() As IImportSourceFile Implements IComInterop.NewImportSourceFile
            Return New ImportSourceFile
        End Function
        <CLSCompliant(False)>
        Public Function NewCustomer(ByVal Session As ISession) As ICustomer Implements IComInterop.NewCustomer
            Return New Customer(Session)
        End Function
        <CLSCompliant(False)>
        Public Function NewSalesOrder(ByVal Session As ISession) As ISalesOrder Implements IComInterop.NewSalesOrder
            Return New SalesOrder(Session)
        End Function
        <CLSCompliant(False)>
        Public Function NewSalesOrder2(ByVal Session As ISession, ByVal rsOrder As ADODB.Recordset, ByVal rsOrderDetail As ADODB.Recordset, ByVal rsOrderDetailLot As ADODB.Recordset, Optional ByVal RecordsetUtilities As Object = Nothing, Optional ByVal rsPayment As ADODB.Recordset = Nothing) As ISalesOrder Implements IComInterop.NewSalesOrder2
            Return New SalesOrder(Session, rsOrder, rsOrderDetail, rsOrderDetailLot, RecordsetUtilities, rsPayment)
        End Function
        <CLSCompliant(False)>
        Public Function NewIntacct(ByVal Session As ISession) As IIntacct Implements IComInterop.NewIntacct
            Return New Intacct(Session)
        End Function

        ''' <summary>
        ''' Create a new Intacct that will login to Intacct manually when necessary using
        ''' the logon parameters passed in (rather than using the logins and passwords
        ''' found in the database)
        ''' </summary>
        <CLSCompliant(False)>
        Public Function NewIntacct2(UserID As String, Password As String, CompanyID As String, EntityID As String, Session As ISession) As IIntacct Implements IComInterop.NewIntacct2
            ' CType to the concrete Session class throws InvalidCastException for any other
            ' ISession implementation.
            Return New Intacct(UserID, Password, CompanyID, EntityID, CType(Session, Session))
        End Function

        Public Function NewIntacctNoSession(UserID As String, ByVal Password As String, ByVal CompanyID As String, ByVal EntityID As String, ACCTivateConfig As IApplicationConfiguration) As IIntacct Implements IComInterop.NewIntacctNoSession
            ' Builds the object from an ApplicationConfiguration instead of a session. The
            ' argument must be the concrete ApplicationConfiguration class or the cast throws.
            Return New Intacct(UserID, Password, CompanyID, EntityID, CType(ACCTivateConfig, ApplicationConfiguration))
        End Function

        <CLSCompliant(False)>
        Public Function NewInventoryLotSerials1(ByVal Session As ISession) As IInventoryLotSerials Implements IComInterop.NewInventoryLotSerials1
            Return New InventoryLotSerials(Session)
        End Function
        <CLSCompliant(False)>
        Public Function NewInventoryLotSerials2(ByVal Session As ISession, ByVal LotSerialRecords As ADODB.Recordset) As IInventoryLotSerials Implements IComInterop.NewInventoryLotSerials2
            Return New InventoryLotSerials(Session, LotSerialRecords)
        End Function
        <CLSCompliant(False)>
        Public Function NewInventorySession(ByVal Session As ISession, ByVal InvSessionRS As ADODB.Recordset, ByVal InvTransactionsRS As ADODB.Recordset, ByVal InvDetailsRS As ADODB.Recordset, ByVal InvComponentsRS As ADODB.Recordset) As IInventorySession Implements IComInterop.NewInventorySession
            Return New InventorySession(Session, InvSessionRS, InvTransactionsRS, InvDetailsRS, InvComponentsRS)
        End Function

        <CLSCompliant(False)>
        Public Function NewSalesOrderTimeFromIssue(ByVal Session As ISession, ByVal GUIDIssue As String) As ISalesOrder Implements IComInterop.NewSalesOrderTimeFromIssue
            ' Delegates to a shared SalesOrder method instead of a constructor. The overloads
            ' ending in 2 also pass a details recordset.
            Return SalesOrder.OpenTimeFromIssue(Session, GUIDIssue)
        End Function

        <CLSCompliant(False)>
        Public Function NewSalesOrderMaterialsFromIssue(ByVal Session As ISession, ByVal GUIDIssue As String) As ISalesOrder Implements IComInterop.NewSalesOrderMaterialsFromIssue
            Return SalesOrder.OpenMaterialsFromIssue(Session, GUIDIssue)
        End Function

        <CLSCompliant(False)>
        Public Function NewSalesOrderTimeFromIssue2(ByVal Session As ISession, ByVal GUIDIssue As String, ByVal Details As ADODB.Recordset) As ISalesOrder Implements IComInterop.NewSalesOrderTimeFromIssue2
            Return SalesOrder.OpenTimeFromIssue(Session, GUIDIssue, Details)
        End Function

        <CLSCompliant(False)>
        Public Function NewSalesOrderMaterialsFromIssue2(ByVal Session As ISession, ByVal GUIDIssue As String, ByVal Details As ADODB.Recordset) As ISalesOrder Implements IComInterop.NewSalesOrderMaterialsFromIssue2
            Return SalesOrder.OpenMaterialsFromIssue(Session, GUIDIssue, Details)
        End Function

        <CLSCompliant(False)>
        Public Function NewSalesOrder3(ByVal Session As ISession, ByVal OrderPK As String, Optional ByVal ByGUID As Boolean = True) As ISalesOrder Implements IComInterop.NewSalesOrder3
            ' ByGUID defaults to True when a COM client omits it, and both values go straight to
            ' LoadOrder.
            Return SalesOrder.LoadOrder(Session, OrderPK, ByGUID)
        End Function

        <CLSCompliant(False)>
        Public Function NewAddressBase(ByVal User As ACCTivateAppInterfaces.IUser) As IAddressBase Implements IComInterop.NewAddressBase
            Return New Address(User)
        End Function

        <CLSCompliant(False)>
        Public Function NewPOShipToAddress(ByVal User As ACCTivateAppInterfaces.IUser) As IAddressBase Implements IComInterop.NewPOShipToAddress
            Return New POShipToAddress(User)
        End Function

        <CLSCompliant(False)>
        Public Function NewSoldToAddress(ByVal User As ACCTivateAppInterfaces.IUser) As IAddressBase Implements IComInterop.NewSoldToAddress
            Return New SoldToAddress(User)
        End Function

        <CLSCompliant(False)>
        Public Function NewShipToAddress(ByVal User As ACCTivateAppInterfaces.IUser) As IAddressBase Implements IComInterop.NewShipToAddress
            Return New ShipToAddress(User)
        End Function

        <CLSCompliant(False)>
        Public Function NewIssueAddress(ByVal User As ACCTivateAppInterfaces.IUser) As IAddressBase Implements IComInterop.NewIssueAddress
            Return New IssueAddress(User)
        End Function

        <CLSCompliant(False)>
        Public Function NewOverridableIssueAddress(ByVal User As ACCTivateAppInterfaces.IUser) As IAddressBase Implements IComInterop.NewOverridableIssueAddress
            Return New OverridableIssueAddress(User)
        End Function

        Public Function NewSMTP(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal UserName As String, ByVal Password As String, ByVal UseTLS As Boolean) As ISMTP Implements IComInterop.NewSMTP
            Return New ACCTivate.SMTP(SMTPServer, SMTPPort, UserName, Password, UseTLS)
        End Function

        <CLSCompliant(False)>
        Public Function NewAttachmentsModel() As IAttachmentsModel Implements IComInterop.NewAttachmentsModel
            Return New ACCTivate.AttachmentsModel()
        End Function

        Public Function NewDBVerify(ApplicationConfig As IApplicationConfiguration) As IDBVerify Implements IComInterop.NewDBVerify
            Return New DBVerify(ApplicationConfig)
        End Function

        Public Function NewProcessCreditCard(Session As ISession, CCProcessor As ENCCProcessor, TestMode As Boolean) As IProcessCreditCard Implements IComInterop.NewProcessCreditCard
            ' A value of -1 is not used as a processor. It makes the method read the company's
            ' OrderProcessing/CCProcessor option instead. The option text is parsed as an integer
            ' and cast to the enum without a range check. Empty or non-numeric text becomes None,
            ' which throws below.
            If CCProcessor = -1 Then
                ' Implicit narrowing to the concrete Session class, reached only on the -1 path.
                ' Another ISession implementation fails here.
                Dim s As Session = Session
                Dim val = s.Company.GetOptionStr("OrderProcessing", "CCProcessor")
                Dim iCCProcessor As Integer
                If Integer.TryParse(val, iCCProcessor) Then
                    CCProcessor = CType(iCCProcessor, ENCCProcessor)
                Else
                    CCProcessor = ENCCProcessor.None
                End If
            End If

            ' Only Intuit and ANet return an object. None throws ArgumentException with no
            ' parameter name. Any other value, including an integer read from the option that
            ' matches no handled member, throws ArgumentException naming CCProcessor.
            Select Case CCProcessor
                Case ENCCProcessor.None
                    Throw New System.ArgumentException("Credit card processing is not enabled for this company")
                Case ENCCProcessor.Intuit
                    Return New IntuitProcessCreditCard(Session, TestMode)
                Case ENCCProcessor.ANet
                    Return New ANetProcessCreditCard(Session, TestMode)
                Case Else
                    Throw New System.ArgumentException("Unknown CCProcessor " & CCProcessor.ToString, "CCProcessor")
            End Select
        End Function

        ''' <summary>
        ''' Looks for an ACCTivateDataPath entry in Acctivate.exe.config in the given folder,
        ''' because OpenExeConfiguration adds .config to the path it receives. If the entry exists,
        ''' its value is returned and DataPathInConfig is set to True; otherwise ACCTivatePath is
        ''' returned unchanged.
        ''' </summary>
        Public Function GetLogParentPath(ByVal ACCTivatePath As String, ByRef DataPathInConfig As Boolean) As String Implements IComInterop.GetLogParentPath
            ' Reset first so the ByRef flag is False on every path that does not find the setting.
            DataPathInConfig = False
            Try
                Dim Config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(Path.Combine(ACCTivatePath, "Acctivate.exe"))
                If Config.AppSettings.Settings("ACCTivateDataPath") IsNot Nothing Then
                    DataPathInConfig = True
                    Return Config.AppSettings.Settings("ACCTivateDataPath").Value
                End If
            Catch ex As System.Configuration.ConfigurationErrorsException
            End Try
            ' Reached when the key is missing or the config file cannot be parsed. Only
            ' ConfigurationErrorsException is caught, so other failures propagate, such as an
            ' invalid path argument.
            Return ACCTivatePath
        End Function

        Public Function NewMimeMessage(ByVal MessagePath As String) As IReadonlyEmailMessage Implements IComInterop.NewMimeMessage
            Return New MimeMessage(MessagePath)
        End Function

        Public Function NewOutlookMessage(IStorage As Object) As IReadonlyEmailMessage Implements IComInterop.NewOutlookMessage
            Dim Result As New OutlookMessage
            ' The COM client passes a raw IStorage as Object, and DirectCast gives it the native
            ' interface. When OpenMsgFromIStorage returns False, ACCTivateException is thrown and
            ' no message is returned.
            If Not Result.OpenMsgFromIStorage(DirectCast(IStorage, EmailMessage.NativeMethods.IStorage), OutlookMessage.OpenResult.Success) Then
                Throw New ACCTivateException("Could not parse Outlook message")
            End If
            Return Result
        End Function

        Public Function NewProductComponentTrackTraceSource(User As IUser, GUIDProduct As String) As Object Implements IComInterop.NewProductComponentTrackTraceSource
            ' Value on the Nullable result throws InvalidOperationException if ToNullableGuid
            ' returns Nothing for the given text.
            Return New ProductComponentTrackTraceSource(User, Common.ToNullableGuid(GUIDProduct).Value)
        End Function

        Public Function NewImportProductAlt(Import As IImportDocument, WriteToDb As Boolean) As IImport Implements IComInterop.NewImportProductAlt
            Return New DataExchange.Import.ImportProductAlt(Import, WriteToDb)
        End Function

        Public Function NewImportProductClass(Import As IImportDocument, WriteToDb As Boolean) As IImport Implements IComInterop.NewImportProductClass
            Return New DataExchange.Import.ImportProductClass(Import, WriteToDb)
        End Function

        Public Function NewImportProductType(Import As IImportDocument, WriteToDb As Boolean) As IImport Implements IComInterop.NewImportProductType
            Return New DataExchange.Import.ImportProductType(Import, WriteToDb)
        End Function

        Public Function NewXPathParser(Xml As String) As IXPathParser Implements IComInterop.NewXPathParser
            Return New XPathParser(Xml)
        End Function

        Public Function NewStyleGen() As IStyleGen Implements IComInterop.NewStyleGen
            Return New StyleGen
        End Function

        Public Function NewCmdBarUtil() As ICmdBarUtil Implements IComInterop.NewCmdBarUtil
            ' A construction failure is rethrown as ACCTivateException. Its message holds the
            ' stack of the exception and of its inner exception, separated by a blank line, so an
            ' OLE client gets both in one string.
            Dim Result As CommandBarUtilities = Nothing
            Try
                Result = New CommandBarUtilities
            Catch ex As Exception
                Dim s As String = ex.SimpleStack() & vbCrLf & vbCrLf &
                    ex.InnerException.SimpleStack()
                Throw New ACCTivateException(s)
            End Try
            Return Result
        End Function

        Public Function NewOrderManagementBars(Session As ISession) As IDocumentManagementBars Implements IComInterop.NewOrderManagementBars
            Return New OrderManagementBars(Session)
        End Function

        Public Function NewEmailMessage() As IEmailMessage Implements IComInterop.NewEmailMessage
            Return New ACCTivate.EmailMessage
        End Function

        Public Function NewAdhocFilter() As IAdhocFilter Implements IComInterop.NewAdhocFilter
            Return New AdhocFilter
        End Function

        Public Function NewReport(ByVal Info As IReportSettings, ByVal Criteria As IRptCriteria) As IReport Implements IComInterop.NewReport
            ' Both casts require the concrete ReportSettings and RptCriteria classes.
            Return New ACCTivate.Report(CType(Info, ReportSettings), CType(Criteria, RptCriteria))
        End Function

        Public Function NewReport2(ByVal Session As ISession, ByVal ReportID As String, ByVal Criteria As IRptCriteria) As IReport Implements IComInterop.NewReport2
            ' Builds the report from a session and ReportID, and passes the criteria interface
            ' through without a cast.
            Return New ACCTivate.Report(Session, ReportID, Criteria)
        End Function

        Public Function NewReportSettings(ByVal Session As ISession, ByVal ReportID As String) As IReportSettings Implements IComInterop.NewReportSettings
            Return New ACCTivate.ReportSettings(Session, ReportID)
        End Function

        Public Function NewReportSettingsByReportPath(ByVal Session As ISession, ByVal ReportPath As String) As IReportSettings Implements IComInterop.NewReportSettingsByReportPath
            Return ReportSettings.NewByReportPath(Session, ReportPath)
        End Function

        Public Function NewRptCriteria() As IRptCriteria Implements IComInterop.NewRptCriteria
            Return New RptCriteria
        End Function

        Public Function NewRptCriterion() As IRptCriterion Implements IComInterop.NewRptCriterion
            Return New RptCriterion
        End Function

        Public Function NewRptSelectionCriterion() As IRptSelectionCriterion Implements IComInterop.NewRptSelectionCriterion
            Return New RptSelectionCriterion
        End Function

        Public Function NewShoppingCartTemplate(Session As ISession, TemplateID As String, DocumentID As String) As IShoppingCartTemplate Implements IComInterop.NewShoppingCartTemplate
            Return New DataExchange.ShoppingCartTemplate(Session, TemplateID, DocumentID)
        End Function

        Public Function NewShoppingCartTemplate2(Session As ISession, TemplateID As String) As IShoppingCartTemplate Implements IComInterop.NewShoppingCartTemplate2
            ' Loads an existing template through the shared Load method. The other two template
            ' factories instead construct a template from IDs or from recordsets.
            Return DataExchange.ShoppingCartTemplate.Load(Session, TemplateID)
        End Function

        Public Function NewShoppingCartTemplate3(Session As ISession, ImportRS As ADODB.Recordset, ImportSourceFileRS As ADODB.Recordset, ImportSourceFieldsRS As ADODB.Recordset, TemplateOptionsRS As ADODB.Recordset, ImportMapRS As ADODB.Recordset, ImportConversionRS As ADODB.Recordset, NamespaceRS As ADODB.Recordset, TableMapRS As ADODB.Recordset, CodeConversionRS As ADODB.Recordset, SkuRS As ADODB.Recordset, ImpExpFileTypeRS As ADODB.Recordset, ByVal RecordsetUtilities As IRecordsetUtilities) As IShoppingCartTemplate Implements IComInterop.NewShoppingCartTemplate3
            Return New DataExchange.ShoppingCartTemplate(Session, ImportRS, ImportSourceFileRS, ImportSourceFieldsRS, TemplateOptionsRS, ImportMapRS, ImportConversionRS, NamespaceRS, TableMapRS, CodeConversionRS, SkuRS, ImpExpFileTypeRS, RecordsetUtilities)
        End Function

        Public Function NewWorkOrderDataSet(Session As ISession) As IWorkOrderDataSet Implements IComInterop.NewWorkOrderDataSet
            Return New WorkOrderDataSet(Session)
        End Function

        Public Function NewImportRecord(Optional ByVal RecordsetUtilities As IRecordsetUtilities = Nothing) As IImportRecord Implements IComInterop.NewImportRecord
            Return New DataExchange.Import.ImportRecord(RecordsetUtilities)
        End Function

        Public Function NewImportRecords() As IImportRecords Implements IComInterop.NewImportRecords
            Return New DataExchange.Import.ImportRecords
        End Function

        Public Function NewImportProduct() As IImportProduct Implements IComInterop.NewImportProduct
            Return New DataExchange.Import.ImportProduct
        End Function

        Public Function NewPicklist(ByVal Session As ISession, ByVal GUIDPicklist As String) As IPicklist Implements IComInterop.NewPicklist
            ' Common.ToGuid converts the string key before the picklist is built.
            Return New Documents.Picklist(Session, Common.ToGuid(GUIDPicklist))
        End Function

        Public Function NewExcelDataOnlyFormatOptionsWrapper() As IExcelDataOnlyFormatOptionsWrapper Implements IComInterop.NewExcelDataOnlyFormatOptionsWrapper
            Return New ExcelDataOnlyFormatOptionsWrapper
        End Function

        Public Function NewColumnSortList(Columns As String) As IColumnSortList Implements IComInterop.NewColumnSortList
            Return New ColumnSortList(Columns)
        End Function

        Public Function NewShippingWorkstationSync(User As IUser, Optional SignalControl As ISignalControl = Nothing) As IShippingWorkstationSync Implements IComInterop.NewShippingWorkstationSync
            Return New DataExchange.ShippingWorkstationSync(User, SignalControl)
        End Function

        Public Function NewDataExchangeLog() As IDataExchangeLog Implements IComInterop.NewDataExchangeLog
            Return New DataExchange.Log
        End Function

#End Region


#Region "IDisposable Support"
        ''' <summary>
        ''' Set at the end of Dispose(Boolean), so a second call skips Close.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Calling Dispose a second time does nothing. The only cleanup is unregistering from
            ' Objects and detaching the handlers; the disposing branch is empty.
            If Not Me.disposedValue Then
                If disposing Then
                End If
                ' Close runs whatever the disposing flag is, since it only touches the shared list
                ' and the static events.
                Close()
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            ' Tells the garbage collector that no finalizer work remains for this instance.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
