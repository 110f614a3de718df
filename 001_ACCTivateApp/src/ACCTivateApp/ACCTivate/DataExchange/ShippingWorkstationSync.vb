' Runs shipping-workstation work as queued background tasks: exporting orders, importing packages,
' and a combined sync that downloads shipments and fulfillments, processes them and then imports
' packages. The constructor loads the "ShipStation" template; if it is a shipworkstation template
' with no namespace rows, the constructor resets and saves it. Each sync or export opens its
' connector through OpenShipStation, which returns Nothing unless that template exists, is active
' and has the shipworkstation document ID. Callers queue Task objects through the Queue methods,
' InternalQueueTask merges them with matching queued tasks, and Task.Run dispatches by TaskType to
' the public methods. StartAutomaticSync runs a loop on a second BackgroundProcess that queues a
' sync about every five to six minutes until it is stopped.
Option Strict On
Option Explicit On

Imports System
Imports System.Threading
Imports System.Collections.Generic
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.DataExchange

    Public Class ShippingWorkstationSync
        Inherits BackgroundProcess
        Implements IShippingWorkstationSync


        Private Const Testing As Boolean = False

        ''' <summary>
        ''' Loaded in the constructor. It stays Nothing when the license option is missing or the
        ''' load returns Nothing, and IsShipStationEnabled checks this before any use.
        ''' </summary>
        Private m_Template As ShoppingCartTemplate


        Public Sub New(ByVal User As User, Optional ByVal SignalControl As SignalControl = Nothing)
            MyBase.New(User, SignalControl)

            Try
                ' Sends this process's log to the shared log under the ShipWorkstation
                ' subdirectory, with the user as header.
                m_Log.WriteToSharedLog = True
                m_Log.Subdirectory = "ShipWorkstation"
                m_Log.LogHeader = User

                Using Session As Session = User.OpenSession()
                    ' Without the ShipWorkstation license option the template is never loaded, so
                    ' OpenShipStation later returns Nothing and syncs and exports do no connector
                    ' work.
                    If Session.Application.IsAuthorized(LicenseOption.ShipWorkstation) Then
                        'Ship Station template
                        m_Template = ShoppingCartTemplate.Load(Session, "ShipStation")

                        'add namespace on start up for old templates
                        If m_Template IsNot Nothing Then
                            If String.Equals(m_Template.DocumentID, "shipworkstation", StringComparison.InvariantCultureIgnoreCase) Then
                                ' A template with no namespace rows has its source reset and is
                                ' saved. AcceptChanges then marks the in-memory copy as matching
                                ' what was saved.
                                If m_Template.NamespaceTable.DefaultView.Count = 0 Then
                                    m_Template.ResetSource(Session, False, True, True, True, True)
                                    m_Template.Update(Session)
                                    m_Template.AcceptChanges()
                                End If
                            End If
                        End If
                    End If
                End Using
            Catch ex As Exception
                ErrorLog.MsgLog(User, "Exception occurred in ShippingWorkstationSync.New()", ex)
                ' The exception is logged and then rethrown, so construction fails instead of
                ' leaving a process with no template.
                Throw
            End Try
        End Sub


        ''' <summary>
        ''' Merging rule: without Expedite, only the first item of m_Queue is compared; with
        ''' Expedite, every queued task is scanned. When a match is found, the queued task is
        ''' returned in place of the new one, which is never queued.
        ''' </summary>
        Protected Overrides Function InternalQueueTask(ByVal NewTask As BackgroundTask,
                                                       Optional ByVal Expedite As Boolean = False) As BackgroundTask

            Dim Task As ShippingWorkstationSync.Task = CType(NewTask, ShippingWorkstationSync.Task)

            For Each QueuedItem As BackgroundTask In Me.m_Queue
                Dim QueuedTask As Task = CType(QueuedItem, Task)

                ' Only tasks of the same type can merge; a Nop task never merges and always falls
                ' through to the base queue.
                If QueuedTask.TaskType = Task.TaskType Then
                    If QueuedTask.TaskType = ShippingWorkstationSync.TaskType.SyncAndImportPackages Then
                        'This task is a stub that syncs orders. Can't have more than one of these in a queue.
                        'There is a chance that a request to sync ship station and then import packages will get added
                        'while another sync is running. This will result in some packages not being loaded since
                        'we are asking the sync happen right after the orders were synced to ship station.
                        'those orders might have been synced but not shipped and not imported to web.
                        '
                        'Simple solution is to delay the requested sync and package import.
                        'If packages were imported, then syncing orders won't matter too much. It should happen right away.
                        'When a packages are imported we don't call sync and import packages, so this is not a concern.
                        Return QueuedTask
                    ElseIf QueuedTask.TaskType = ShippingWorkstationSync.TaskType.ImportPackages Then
                        ' An ImportPackages task with no PKs means all orders. Examples: a queued
                        ' all-orders task absorbs any new one; a queued {A} meeting a new
                        ' all-orders task is emptied and so becomes all-orders; a queued {A} and a
                        ' new {B} with the same ByGUID become {A, B}. If ByGUID differs, the new
                        ' task is queued on its own.
                        If QueuedTask.NoPKs Then
                            'This task is a stub. Can't have more than one of these in a queue that affects all orders.
                            Return QueuedTask
                        ElseIf Task.NoPKs Then
                            'This task will affect all orders. Make any previously queued tasks moot.
                            QueuedTask.OrderPKs = New List(Of String)
                            Return QueuedTask
                        ElseIf QueuedTask.ByGUID = Task.ByGUID Then
                            'QueuedTask and task both have a list of orders.
                            QueuedTask.OrderPKs.AddRange(Task.OrderPKs)
                            ' AddRange keeps duplicates, so an order queued twice is processed
                            ' once for each entry.
                            Return QueuedTask
                        End If
                    ElseIf QueuedTask.TaskType = ShippingWorkstationSync.TaskType.ExportOrdersToShip Then
                        'This task has a list of orders.
                        If QueuedTask.ByGUID = Task.ByGUID Then
                            'QueuedTask and task both have a list of orders.
                            QueuedTask.OrderPKs.AddRange(Task.OrderPKs)
                            ' Export tasks merge only when both identify orders the same way, GUID
                            ' or not; otherwise the new task is queued separately.
                            Return QueuedTask
                        End If
                    End If
                End If

                ' Ends the scan after the first queued item unless Expedite is set.
                If Not Expedite Then
                    Exit For
                End If
            Next

            ' No merge took place, so the new task goes to the base queue.
            Return MyBase.InternalQueueTask(Task, Expedite)
        End Function

        Public Overrides ReadOnly Property DefaultStatus As String
            Get
                Return "Syncing"
            End Get
        End Property

        ''' <summary>
        ''' This private member and the other interface-only members below expose base members
        ''' through IShippingWorkstationSync.
        ''' </summary>
        Private ReadOnly Property Busy() As Boolean Implements IShippingWorkstationSync.Busy
            Get
                Return MyBase.Busy
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                ' The count is read while holding m_Monitor.
                SyncLock m_Monitor
                    Return m_Queue.Count
                End SyncLock
            End Get
        End Property

        Public Overrides Sub RequestStop()
            ' The automatic loop is stopped first, so it cannot queue another sync once this
            ' process starts stopping.
            StopAutomaticSync()

            MyBase.RequestStop()
        End Sub

        Private Sub RequestStopI() Implements IShippingWorkstationSync.RequestStop
            Me.RequestStop()
        End Sub

        Private ReadOnly Property StopRequested() As Boolean Implements IShippingWorkstationSync.StopRequested
            Get
                Return MyBase.StopRequested
            End Get
        End Property

        'ASSUMES CALLING CODE HAS A SESSION AND A TRANSACTION
        Private Function OpenShipStation(ByVal Session As Session) As ShipStationConnector
            ' Before each connection, pending shipping-workstation changes are reloaded into the
            ' template, and the session, template and log are wrapped in a new ConnectorState. A
            ' result of Nothing tells callers to skip their connector work.
            If IsShipStationEnabled Then
                m_Template.ReloadShippingWorkstationChanges(Session)
                Dim State As New ConnectorState(Session, m_Template, "", m_Log, Nothing)
                Return New ShipStationConnector(State)
            Else
                Return Nothing
            End If
        End Function

        Private ReadOnly Property IsShipStationEnabled() As Boolean Implements IShippingWorkstationSync.IsShipStationEnabled
            Get
                Return (m_Template IsNot Nothing) AndAlso
                        (m_Template.Active) AndAlso
                        (String.Equals(m_Template.DocumentID, "shipworkstation", StringComparison.InvariantCultureIgnoreCase))
            End Get
        End Property

        Public Sub ImportPackages(Optional ByVal OrderPK As String = "", Optional ByVal ByGUID As Boolean = False)
            Try
                ' Errors are logged and swallowed, so one failing order does not stop the loop
                ' over several orders in Task.Run.
                Global.ACCTivateApp.ACCTivate.ImportPackages.ImportPackagesUserOnly(User, OrderPK, ByGUID)
            Catch ex As Exception
                Log.LogException(ex)
                'NOP
            End Try
        End Sub

        Public Sub SyncAndImportPackages()
            'May throw.

            'used to be when we changed and catalog (product, journal, kit or digital fulfillment), a fulfillment was posted
            'this is confusing to customers and was corrected: two different code paths
            'diffent code path should produce the same results or be combined into one code path.

            Using Session As Session = m_User.OpenSession()
                'call to ship workstation driver
                'maybe there is a progress tracker
                Dim OrderConnector = OpenShipStation(Session)
                If OrderConnector IsNot Nothing Then
                    Try
                        'get shipment and fulfillment data and process it
                        Dim LastDocumentDate As Date? = ShoppingCartTemplate.ParseOptionDate(
                                    OrderConnector.State.Template.GetOption("Sync", "LastShipmentImportDate"))
                        If LastDocumentDate.HasValue Then
                            ' The last import time is moved back 15 minutes so this download
                            ' overlaps the previous one; for example, 10:00 becomes 9:45. The
                            ' subtraction is done in UTC and the result is converted back to local
                            ' time.
                            LastDocumentDate = LastDocumentDate.Value.ToUniversalTime.AddMinutes(-15).ToLocalTime
                        End If

                        Dim sync As New WebShoppingCartSync(User, OrderConnector.State.Template)
                        ' The sync is given OrderConnector.State, and the XML files checked below
                        ' are read from that state's TempDirectory.
                        sync.SetStateAndOpenConnector(OrderConnector.State)

                        'Download all shipments and fulfillments, even before last date, because they may be shipments (fulfillments)
                        'that could not be matched to the Acctivate order number.
                        sync.DownloadShipments(OrderConnector.State.Progress, LastDocumentDate, Nothing) 'NOTE: LastDocumentDate should be UTC.
                        sync.DownloadFulfillments(OrderConnector.State.Progress, LastDocumentDate, Nothing) 'NOTE: LastDocumentDate should be UTC.

                        ' One processor handles both files. Its last ProcessXMLFile argument is
                        ' False for shipments and True for fulfillments.
                        Dim ShipmentProcessor As New ProcessShipmentsFromXML(OrderConnector.State.Session, OrderConnector.State.Template, Nothing, Log, AddressOf ACCTivateApp.ACCTivate.DataExchange.ShoppingCart.Common.DefaultConverter)

                        'import package information onto Acctivate orders.
                        If Common.FileExists(OrderConnector.State.TempDirectory & "\shipments-acctivate.xml") Then
                            ' Each file is processed only if the download created it.
                            Using Log.Context.OpenSubdocumentSection("shipment")
                                Dim ShipmentsFromXML As ShipmentsFromXML = ProcessShipmentsFromXML.LoadXMLFile(OrderConnector.State.TempDirectory & "\shipments-acctivate.xml")
                                ShipmentProcessor.ProcessXMLFile(ShipmentsFromXML, True, True, False)
                            End Using
                        End If
                        If Common.FileExists(OrderConnector.State.TempDirectory & "\fulfillments-acctivate.xml") Then
                            Using Log.Context.OpenSubdocumentSection("fulfillment")
                                Dim ShipmentsFromXML As ShipmentsFromXML = ProcessShipmentsFromXML.LoadXMLFile(OrderConnector.State.TempDirectory & "\fulfillments-acctivate.xml")
                                ShipmentProcessor.ProcessXMLFile(ShipmentsFromXML, True, True, True)
                            End Using
                        End If

                        'If errors, will still need to update date, else will download 
                        'failures hundreds of times over the next 24 hours.
                        OrderConnector.State.Template.SetOption("Sync", "LastShipmentImportDate", ShoppingCartTemplate.FormatOptionDate(Now))
                        ' These two steps run only if nothing above threw. After an exception the
                        ' stored date stays the same, so the next sync downloads from the old date
                        ' again.
                        OrderConnector.State.Template.Update(Session)
                    Catch ex As Exception
                        Log.LogException(ex)
                        'Continue processing
                    End Try

                    Try
                        ' The temp files, the error log and the template mapping are copied to a
                        ' dated log folder only when the template has logging on. The temp
                        ' directory is deleted either way, unless an earlier step in this block
                        ' throws.
                        If OrderConnector.State.Template.WriteLog AndAlso OrderConnector.State.TempDirectoryExists Then
                            Dim LogDirectory As String = WebShoppingCartSync.GetLogDirectory(m_User.Application, "ShipWorkstation", Now)
                            If Not IO.Directory.Exists(LogDirectory) Then
                                MkDir(LogDirectory)
                            End If
                            If Common.DirExists(LogDirectory) Then
                                CopyFiles(OrderConnector.State.TempDirectory, LogDirectory, True, False)
                            End If

                            'copy error log
                            Dim ErrorLogFilename As String = ErrorLog.LogFilename()
                            Dim ErrorLogFullPath As String = ErrorLog.LogFilepath(m_User.LogHeader.LogDirectory,
                                                                                  Log.Subdirectory,
                                                                                  ErrorLogFilename)
                            If Common.FileExists(ErrorLogFullPath) Then
                                Dim destFile As String = System.IO.Path.Combine(LogDirectory, ErrorLogFilename)
                                Try
                                    ' A failure to copy the error log is ignored, so the template
                                    ' mapping is still written.
                                    CopyFiles(ErrorLogFullPath, destFile, False, False)
                                Catch ex As Exception
                                    'ignore exceptions, continue
                                End Try
                            End If

                            If Common.DirExists(LogDirectory) Then
                                Utilities.LogTemplateMapping(Session, LogDirectory, OrderConnector.State.Template.TemplateID)
                            End If
                        End If
                        OrderConnector.State.DeleteTempDirectory()
                    Catch ex As Exception
                        Log.LogException(ex)
                        'Continue processing
                    End Try
                End If

                Try
                    ' Packages are imported for all orders even when no connector was opened,
                    ' because this call is outside the connector check.
                    ImportPackages()
                Catch ex As Exception
                    Log.LogException(ex)
                    'NOP
                End Try
            End Using
        End Sub

        Public Function QueueImportPackages(Optional ByVal OrderPK As String = "",
                                            Optional ByVal ByGUID As Boolean = False,
                                            Optional ByVal Expedite As Boolean = False) As IBackgroundTask Implements IShippingWorkstationSync.QueueImportPackages

            Dim PKs As New List(Of String)
            ' An empty OrderPK leaves the list empty, which Task treats as all orders (NoPKs).
            If OrderPK <> "" Then
                PKs.Add(OrderPK)
            End If

            Return QueueTask(New Task(TaskType.ImportPackages, PKs, ByGUID), Expedite)
        End Function

        Public Function QueueSyncAndImportPackages(Optional ByVal Expedite As Boolean = False) As IBackgroundTask Implements IShippingWorkstationSync.QueueSyncAndImportPackages
            ' Always an all-orders request, so InternalQueueTask can fold it into a matching
            ' queued sync.
            Return QueueTask(New Task(TaskType.SyncAndImportPackages, New List(Of String), False), Expedite)
        End Function

        Public Sub ExportOrdersToShip(ByVal Progress As ProgressTracker, ByVal OrderPKs() As String, Optional ByVal IsGUID As Boolean = True)
            Using Session As Session = User.OpenSession

                'call to ship workstation driver
                'maybe there is a progress tracker
                Dim OrderConnector = OpenShipStation(Session)
                If OrderConnector IsNot Nothing Then
                    Try
                        ' OrdersReadyToShip loads the requested orders that are ready to go out.
                        Dim orders As New OrdersReadyToShip(Session, OrderConnector.State.Template, OrderPKs, IsGUID)

                        ' With no orders, nothing is uploaded or marked. If the upload throws, the
                        ' exception is logged and orders.Update still records which orders were
                        ' exported.
                        If orders.Count > 0 Then
                            Try
                                'Upload order
                                OrderConnector.UploadReadyToShipOrders(Progress, orders)
                            Catch ex As Exception
                                Log.LogException(ex)
                                'Continue processing
                            End Try

                            'Update which orders were processed.  All orders exported or not exported.
                            orders.Update()
                        End If

                        'Save settings from last sync in case of exception.
                        OrderConnector.State.Template.Update(Session)

                        ' Clears the connector's temp directory whether or not any orders were
                        ' sent.
                        OrderConnector.State.DeleteTempDirectory()

                        ' orders.Count is used here only to check for zero; when it is not zero,
                        ' the exported and unexported counts are worked out again from the
                        ' Exported column.
                        Dim NotExportedCount As Integer = orders.Count
                        If NotExportedCount = 0 Then
                            Log.LogNote("No orders sent to the shipping workstation.", Log.EntryType.InformationNote)
                        Else
                            Dim Exported As New DataView(orders.Orders, "Exported <> 0", "", DataViewRowState.CurrentRows)
                            Dim NotExported As New DataView(orders.Orders, "Exported = 0 OR Exported IS NULL", "", DataViewRowState.CurrentRows)
                            Dim ExportedCount As Integer = Exported.Count
                            NotExportedCount = NotExported.Count

                            Dim ExportedStr As String = ""
                            Dim NotExportedStr As String = ""

                            If ExportedCount = 1 Then
                                Dim OrderNumber As String = CStr2(Exported(0)("OrderNumber"))
                                ExportedStr = "Order " & OrderNumber & " sent to the shipping workstation."
                            ElseIf ExportedCount > 1 Then
                                ExportedStr = CStr2(ExportedCount) & " orders sent to the shipping workstation."
                            End If

                            If NotExportedCount = 1 Then
                                Dim OrderNumber As String = CStr2(NotExported(0)("OrderNumber"))
                                NotExportedStr = "Could not send order " & OrderNumber & " to the shipping workstation."
                            ElseIf NotExportedCount > 1 Then
                                NotExportedStr = "Could not send " & CStr2(NotExportedCount) & " orders to the shipping workstation."
                            End If

                            ' Example: one order 1001 exported and two orders not exported gives
                            ' "Order 1001 sent to the shipping workstation.  Could not send 2
                            ' orders to the shipping workstation." as a warning; any unexported
                            ' order makes the note a warning.
                            Log.LogNote(ExportedStr & If(ExportedStr = "" OrElse NotExportedStr = "", "", "  ") & NotExportedStr, If(NotExportedCount > 0, Log.EntryType.WarningNote, Log.EntryType.InformationNote))
                        End If
                    Catch ex As Exception
                        Log.LogException(ex)
                    End Try
                End If
            End Using
        End Sub

        Private Sub ExportOrdersToShip(ByRef OrderPKs() As String, Optional ByVal IsGUID As Boolean = True) Implements IShippingWorkstationSync.ExportOrdersToShip
            ' The interface version passes a new ProgressTracker, because interface callers do not
            ' supply one.
            ExportOrdersToShip(New ProgressTracker, OrderPKs, IsGUID)
        End Sub


        ''' <summary>
        ''' Loop process and task for automatic sync, kept apart from this process's queue so the
        ''' waiting loop does not hold up queued work; both are Nothing while automatic sync is off.
        ''' </summary>
        Protected m_AutomaticSyncProcess As BackgroundProcess
        Protected m_AutomaticSyncTask As BackgroundTask

        Public Sub StartAutomaticSync()
            ' Does nothing while a loop task already exists, so repeated calls do not start a
            ' second timer.
            If m_AutomaticSyncTask Is Nothing Then
                If m_AutomaticSyncProcess Is Nothing Then
                    m_AutomaticSyncProcess = New BackgroundProcess(User)
                End If
                m_AutomaticSyncTask = m_AutomaticSyncProcess.QueueTask(New BackgroundTaskAction(AddressOf Me.AutomaticSyncProcedure),
                                                                           True)
            End If
        End Sub

        Protected Sub AutomaticSyncProcedure(ByVal Task As BackgroundTask, ByVal Process As BackgroundProcess)
            Dim PulseRNG As New Random

            While True
                ' Monitor.Wait needs the lock on Task and releases it while waiting, so a Pulse on
                ' Task would end the wait early. Cancellation is checked again after waking, so a
                ' stop during the wait ends the loop without queuing a sync.
                SyncLock Task
                    If Process.Canceled OrElse Process.StopRequested OrElse Task.Cancelled Then
                        Exit While
                    End If

                    Dim Reset As Boolean = False
                    ' PulseRNG.Next(59) returns 0 to 58, so each wait lasts 300,000 to 358,000 ms.
                    Monitor.Wait(Task, (300 + PulseRNG.Next(59)) * 1000) 'after 5 minutes due next call to automatic sync success or failure

                    If Process.Canceled OrElse Process.StopRequested OrElse Task.Cancelled Then
                        Exit While
                    End If
                End SyncLock

                Try
                    Dim DBTimestamp As Boolean = False

                    ' This only queues the sync. When a sync task is already at the head of the
                    ' queue, InternalQueueTask returns it instead of adding another.
                    QueueSyncAndImportPackages()
                Catch ex As Exception
                    'do not rethrow, report error then continue
                    Log.LogException(ex)
                End Try
            End While
        End Sub

        Public Sub StopAutomaticSync()
            ' Stops the loop process and cancels its task, then clears both fields so
            ' StartAutomaticSync can begin again later.
            If m_AutomaticSyncProcess IsNot Nothing Then
                m_AutomaticSyncProcess.RequestStop()
                m_AutomaticSyncProcess = Nothing
            End If

            If m_AutomaticSyncTask IsNot Nothing Then
                m_AutomaticSyncTask.Cancel()
                m_AutomaticSyncTask = Nothing
            End If
        End Sub

        Public Function QueueExportOrdersToShip(ByVal OrderPKs() As String,
                                                Optional ByVal IsGUID As Boolean = True,
                                                Optional ByVal Expedite As Boolean = False) As IBackgroundTask
            ' Nothing or an empty array queues nothing and returns Nothing; UBound of an empty
            ' array is -1.
            If OrderPKs Is Nothing OrElse UBound(OrderPKs) < 0 Then
                Return Nothing
            Else
                Return QueueTask(New Task(TaskType.ExportOrdersToShip, OrderPKs, IsGUID), Expedite)
            End If
        End Function

        Public Function QueueExportOrderToShip(ByVal OrderPK As String,
                                               Optional ByVal IsGUID As Boolean = True,
                                               Optional ByVal Expedite As Boolean = False) As IBackgroundTask
            ' An empty PK queues nothing and returns Nothing, so this method cannot create an
            ' all-orders export.
            If OrderPK <> "" Then
                Dim OrderPKs As New List(Of String)
                OrderPKs.Add(OrderPK)
                Return QueueTask(New Task(TaskType.ExportOrdersToShip, OrderPKs, IsGUID), Expedite)
            Else
                Return Nothing
            End If
        End Function

        Private Function QueueExportOrdersToShipI(ByRef OrderPKs() As String,
                                                  Optional ByVal IsGUID As Boolean = True,
                                                  Optional ByVal Expedite As Boolean = False) As IBackgroundTask Implements IShippingWorkstationSync.QueueExportOrdersToShip
            Return QueueExportOrdersToShip(OrderPKs, IsGUID, Expedite)
        End Function

        Public Sub ExportOrderToShip(ByVal OrderPK As String,
                                     Optional ByVal IsGUID As Boolean = True)
            ' Runs the export right away on the calling thread, with a new ProgressTracker.
            ExportOrdersToShip(New ProgressTracker, New String() {OrderPK}, IsGUID)
        End Sub

        ''' <summary>
        ''' The work a queued Task performs; Run dispatches on this value.
        ''' </summary>
        Public Enum TaskType
            Nop = 0
            ImportPackages = 1
            SyncAndImportPackages = 2
            ExportOrdersToShip = 3
        End Enum

        Public Class Task
            Inherits BackgroundTask

            Public TaskType As TaskType
            Public OrderPKs As List(Of String)
            Public ByGUID As Boolean

            ''' <summary>
            ''' The PKs are copied into a new list, so merges into OrderPKs do not change the
            ''' caller's collection, and Nothing gives an empty list.
            ''' </summary>
            Public Sub New(ByVal TaskType As TaskType, ByVal OrderPKs As IEnumerable(Of String), ByVal ByGUID As Boolean)
                Me.TaskType = TaskType
                Me.OrderPKs = New List(Of String)
                If OrderPKs IsNot Nothing Then Me.OrderPKs.AddRange(OrderPKs)
                Me.ByGUID = ByGUID
            End Sub

            Public ReadOnly Property NoPKs() As Boolean
                Get
                    Return OrderPKs.Count = 0
                End Get
            End Property

            Public Overrides Sub Run(ByVal Process As BackgroundProcess)
                ' The cast requires that the task run on a ShippingWorkstationSync process; any
                ' other process type makes it throw.
                Dim ShippingWorkstationSync As ShippingWorkstationSync = CType(Process, ShippingWorkstationSync)

                Select Case Me.TaskType
                    Case ShippingWorkstationSync.TaskType.Nop
                        Process.Log.LogNote("Starting no-op sync.", Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)
                        ' A no-op task that only logs its start and end, five seconds apart.
                        Thread.Sleep(5000)
                        Process.Log.LogNote("Finished no-op sync.", Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)

                    Case ShippingWorkstationSync.TaskType.ImportPackages
                        If NoPKs Then
                            ' An empty list means all orders; otherwise each order is imported
                            ' separately using the task's ByGUID flag.
                            ShippingWorkstationSync.ImportPackages()
                        Else
                            For Each OrderPK As String In Me.OrderPKs
                                ShippingWorkstationSync.ImportPackages(OrderPK, Me.ByGUID)
                            Next
                        End If

                    Case ShippingWorkstationSync.TaskType.SyncAndImportPackages
                        ShippingWorkstationSync.SyncAndImportPackages()

                    Case ShippingWorkstationSync.TaskType.ExportOrdersToShip
                        ' The export reports progress to a subprogress of the running process's
                        ' tracker.
                        ShippingWorkstationSync.ExportOrdersToShip(Process.ProgressTracker.Subprogress, Me.OrderPKs.ToArray, Me.ByGUID)
                End Select
            End Sub
        End Class
    End Class
End Namespace
