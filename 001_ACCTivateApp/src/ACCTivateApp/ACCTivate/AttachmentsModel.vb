' Keeps the attachment lists for one record and fills them from SmartVault on background threads.
' AttachmentsModel holds the current User and AttachmentLocation. Changing the user rebuilds the
' service list, which then lists attachments again; changing only the location lists attachments
' again. Each stage raises Changed with flags for the lists it replaced. SmartVaultService wraps
' the SmartVault client SDK and opens a short-lived application context for each operation,
' pointing it at a record type and ID through a committed message. SmartVaultAttachment fills the
' shared Attachment base from an SDK document and packs document ID, record type and record ID
' into one CSV AttachmentID, which the service splits later to find the document again.
Imports System.Threading
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

''' <summary>
'''    Model that handles querying the sub-program for attached documents and refreshing attached document windows with the updated data.
''' </summary>
Public Class AttachmentsModel
    Implements IAttachmentsModel

    ''' <summary>
    ''' Each flag tells handlers which list was just replaced: services, warnings or attachments.
    ''' When a refresh was started through one of the BG methods, handlers run on that worker
    ''' thread, not on the caller's.
    ''' </summary>
    Public Delegate Sub ChangedEventHandler(ServiceListRefreshed As Boolean, WarningListRefreshed As Boolean, AttachmentListRefreshed As Boolean)

    ''' <summary>
    ''' Set directly by the six-argument SetAttachmentLocation, or through the User property; only
    ''' the property setter starts a refresh by itself.
    ''' </summary>
    Private m_User As User
    ''' <summary>
    ''' Replaced as a whole by GetServiceList rather than edited in place, so a reference taken
    ''' earlier keeps the old services.
    ''' </summary>
    Private m_Services As New List(Of IAttachmentService)
    ''' <summary>
    ''' Cleared at the start of each service refresh; attachment refreshes only append, so their
    ''' warnings build up until the next service refresh.
    ''' </summary>
    Private m_Warnings As New List(Of String)
    Private m_Location As AttachmentLocation
    ''' <summary>
    ''' Swapped for a freshly built list at the end of every GetAttachments run, so readers never
    ''' see a half-filled list.
    ''' </summary>
    Private m_Attachments As New List(Of IAttachment)

    ''' <summary>
    ''' The most recently started refresh thread. The BG methods join it before starting another, so
    ''' at most one refresh from this model runs at a time.
    ''' </summary>
    Private m_Thread As Thread

    Public Event Changed As ChangedEventHandler

    ''' <summary>
    ''' User
    ''' </summary>
    Public Property User As User
        Get
            Return m_User
        End Get
        Set(value As User)
            m_User = value
            ' Starts a service refresh even when the same user is assigned again. That refresh
            ' also lists attachments once the services are rebuilt.
            RefreshServicesBG()
        End Set
    End Property

    ''' <summary>
    '''    Set the location of the attached documents.
    ''' </summary>
    Public Property AttachmentLocation As AttachmentLocation
        Get
            Return m_Location
        End Get
        Set(value As AttachmentLocation)
            m_Location = value
            ' Only attachments are refreshed here; the service list built for the current user is
            ' reused.
            RefreshAttachmentsBG()
        End Set
    End Property

    ''' <summary>
    '''    The list of attached documents
    ''' </summary>
    Public ReadOnly Property Attachments As List(Of IAttachment)
        Get
            ' Returns the live list reference. Each refresh replaces it, so callers should read it
            ' again after Changed reports AttachmentListRefreshed.
            Return m_Attachments
        End Get
    End Property

    ''' <summary>
    ''' Count of Attachments
    ''' </summary>
    Public ReadOnly Property AttachmentCount As Integer
        Get
            Return m_Attachments.Count
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether a background refresh is running
    ''' </summary>
    Public ReadOnly Property Busy As Boolean
        Get
            ' Copied to a local so that the null check and IsAlive test the same thread, even if a
            ' BG call swaps m_Thread in between.
            Dim WorkerThread As Thread = m_Thread
            Return WorkerThread IsNot Nothing AndAlso WorkerThread.IsAlive
        End Get
    End Property

    ''' <summary>
    '''    The list of attachment services
    ''' </summary>
    Public ReadOnly Property Services As List(Of IAttachmentService)
        Get
            Return m_Services
        End Get
    End Property

    ''' <summary>
    '''    The list of warnings
    ''' </summary>
    Public ReadOnly Property Warnings As List(Of String)
        Get
            Return m_Warnings
        End Get
    End Property

    ''' <summary>
    '''    The location of the attached documents.
    ''' </summary>
    Public ReadOnly Property Location As AttachmentLocation
        Get
            Return m_Location
        End Get
    End Property

    ''' <summary>
    '''    Set the location of the attached documents.
    ''' </summary>
    Public Sub SetAttachmentLocation(DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String)
        ' Goes through the property setter, so this overload always triggers an attachment
        ' refresh.
        Me.AttachmentLocation = New AttachmentLocation(DocumentType, ACCTivateID, QuickBooksID, DocumentName, DocumentNumber)
    End Sub

    Public Sub SetAttachmentLocation(User As User, DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String)
        Dim ServiceChanged As Boolean
        ' This is a reference comparison. A different User object for the same person still counts
        ' as a change and rebuilds the services.
        If m_User IsNot User Then
            ServiceChanged = True
        End If

        ' Both fields are written directly, bypassing the property setters, so one call starts
        ' exactly one refresh instead of two.
        m_User = User
        m_Location = New AttachmentLocation(DocumentType, ACCTivateID, QuickBooksID, DocumentName, DocumentNumber)

        If ServiceChanged Then
            ' The service refresh ends by listing attachments, so one refresh covers both the new
            ' user and the new location.
            RefreshServicesBG()
        Else
            RefreshAttachmentsBG()
        End If
    End Sub

    Public Sub RefreshAttachmentsBG()
        ' The lock serialises callers. The Join makes this call wait until any earlier refresh
        ' finishes, so the caller's thread blocks for that time.
        SyncLock Me
            If m_Thread IsNot Nothing Then
                m_Thread.Join()
                m_Thread = Nothing
            End If
            m_Thread = New Thread(AddressOf RefreshAttachments)
            m_Thread.Start()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same join-then-start pattern as RefreshAttachmentsBG; the two share m_Thread, so they never
    ''' overlap.
    ''' </summary>
    Public Sub RefreshServicesBG()
        SyncLock Me
            If m_Thread IsNot Nothing Then
                m_Thread.Join()
                m_Thread = Nothing
            End If
            m_Thread = New Thread(AddressOf RefreshServices)
            m_Thread.Start()
        End SyncLock
    End Sub

    Public Sub RefreshServices()
        ' Runs synchronously on the calling thread. The BG wrapper is what moves it onto a worker.
        GetServiceList()
    End Sub

    Public Sub RefreshAttachments()
        GetAttachments()
    End Sub

    Public Sub AddWarning(Warning As String)
        Warnings.Add(Warning)
    End Sub

    Public Sub DeleteWarnings()
        Warnings.Clear()
    End Sub

    Private Function GetServiceList() As List(Of IAttachmentService)
        Dim ServiceList As New List(Of IAttachmentService)
        Dim Service As IAttachmentService
        Dim ErrMsg As String

        ' Warnings are reset before the new services are tried, and listeners are told at once, so
        ' stale messages vanish while the refresh runs.
        DeleteWarnings()
        RaiseEvent Changed(False, True, False)

        ServiceList.Clear()

        If User IsNot Nothing Then
            Try
                ' A SmartVault service is attempted only when the application is licensed for that
                ' option. Otherwise the list stays empty and no attachments are listed.
                If User.Application.IsAuthorized(LicenseOption.SmartVault) Then
                    ErrMsg = ""
                    ' Create reports validation problems through ErrMsg and returns Nothing.
                    ' Failures in the SDK state setup or the connection test come out as
                    ' exceptions, which the Catch below turns into warnings.
                    Service = SmartVaultService.Create(User, ErrMsg)

                    If ErrMsg <> "" Then
                        AddWarning(ErrMsg)
                    Else
                        ServiceList.Add(Service)
                    End If
                End If
            Catch ex As ThreadAbortException
                ' A thread abort is rethrown so the worker can stop; every other failure becomes a
                ' user-visible warning.
                Throw
            Catch ex As Exception
                AddWarning(ex.Message)
            End Try
        End If

        m_Services = ServiceList

        ' Attachments are listed with the new services before the final Changed, so that event is
        ' preceded by an attachment-list event.
        RefreshAttachments()
        RaiseEvent Changed(True, True, False)
        Return ServiceList
    End Function

    Private Function GetAttachments() As List(Of IAttachment)
        Dim AttachmentList As New List(Of IAttachment)
        Dim NewAttachmentList As List(Of IAttachment)
        Dim Service As IAttachmentService
        Dim DocumentID As String

        ' Requires a location, a document type and at least one of the two IDs. Example:
        ' DocumentType "Customer", ACCTivateID "C5", QuickBooksID "" passes this test, but
        ' GetDocumentID picks the empty QuickBooks ID for customers, so the service is skipped.
        If Location IsNot Nothing AndAlso Location.DocumentType <> "" AndAlso (Location.ACCTivateID <> "" OrElse Location.QuickBooksID <> "") Then
            For Each Service In Services
                ' Reset on each pass so a list from the previous service is never added twice when
                ' this service is skipped or fails.
                NewAttachmentList = Nothing

                DocumentID = GetDocumentID(Service)
                If DocumentID <> "" Then
                    Try
                        ' A failing service only adds a warning; results from the other services
                        ' are still collected.
                        NewAttachmentList = Service.ListAttachments(Location.DocumentType, DocumentID)
                    Catch ex As ThreadAbortException
                        Throw
                    Catch ex As Exception
                        AddWarning(ex.Message)
                    End Try
                End If
                If NewAttachmentList IsNot Nothing Then
                    AttachmentList.AddRange(NewAttachmentList)
                End If
            Next
        End If

        m_Attachments = AttachmentList
        RaiseEvent Changed(False, False, True)
        Return AttachmentList
    End Function

    ''' <summary>
    ''' Picks the ID that a given service keys documents on. Example: Location("Invoice", "A1",
    ''' "Q7", ...) with SmartVaultService returns "Q7", because UseACCTivateID is False for
    ''' invoices; for "SalesOrder" it returns "A1".
    ''' </summary>
    Public Function GetDocumentID(Service As IAttachmentService) As String
        If Location Is Nothing Then
            Return ""
        ElseIf Service.UseACCTivateID(Location.DocumentType) Then
            Return Location.ACCTivateID
        Else
            Return Location.QuickBooksID
        End If
    End Function

    ''' <summary>
    ''' The interface hands over an IUser, and CType throws InvalidCastException unless it is really
    ''' a User.
    ''' </summary>
    Private Sub IAttachmentsModel_SetAttachmentLocation(User As IUser, DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String) Implements IAttachmentsModel.SetAttachmentLocation
        SetAttachmentLocation(CType(User, User), DocumentType, ACCTivateID, QuickBooksID, DocumentName, DocumentNumber)
    End Sub

    Private Sub IAttachmentsModel_SetAttachmentLocation(DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String) Implements IAttachmentsModel.SetAttachmentLocation
        SetAttachmentLocation(DocumentType, ACCTivateID, QuickBooksID, DocumentName, DocumentNumber)
    End Sub
End Class

''' <summary>
'''    Stores the document type, ACCTivate ID, QuickBooks ID, and an optional document name and number.
''' </summary>
Public Class AttachmentLocation
    Private m_DocumentType As String
    Private m_ACCTivateID As String
    Private m_QuickBooksID As String
    Private m_DocumentName As String
    Private m_DocumentNumber As String

    Public Sub New(DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String)
        m_DocumentType = DocumentType
        ' The IDs, name and number pass through Common.CStr2, while DocumentType is stored exactly
        ' as given.
        m_ACCTivateID = Common.CStr2(ACCTivateID)
        m_QuickBooksID = Common.CStr2(QuickBooksID)
        m_DocumentName = Common.CStr2(DocumentName)
        m_DocumentNumber = Common.CStr2(DocumentNumber)
    End Sub

    Public ReadOnly Property DocumentType As String
        Get
            Return m_DocumentType
        End Get
    End Property

    Public ReadOnly Property ACCTivateID As String
        Get
            Return m_ACCTivateID
        End Get
    End Property

    Public ReadOnly Property QuickBooksID As String
        Get
            Return m_QuickBooksID
        End Get
    End Property

    Public ReadOnly Property DocumentName As String
        Get
            Return m_DocumentName
        End Get
    End Property

    Public ReadOnly Property DocumentNumber As String
        Get
            Return m_DocumentNumber
        End Get
    End Property

End Class

''' <summary>
'''    SmartVault service wrapper to the SmartVault SDK.
''' </summary>
Public Class SmartVaultService
    Implements IAttachmentService, IAttachmentServiceUploadWindow

    ''' <summary>
    ''' Holds the company's SmartVault settings and the two COM objects created from their ProgIDs,
    ''' and is shared by every context a SmartVaultService opens.
    ''' </summary>
    Private Class SmartVaultState
        Public QBFile As String
        Public SDK As Interop.SVault.Client.SDK.ISmartVaultClientSDK
        Public Utils As Interop.SVault.Client.SDK.Utils.ISmartVaultClientUtils

        Public ApplicationType As String
        Public ApplicationId As String

        Public Sub New(Session As Session)
            QBFile = Session.CompanyIniInfo.QBFile
            ApplicationType = Session.Company.GetOptionStr("SmartVault", "ApplicationType")
            ApplicationId = Session.Company.GetOptionStr("SmartVault", "ApplicationId")

            Try
                ' Activation failures are caught below and leave SDK and Utils as Nothing. That
                ' case then raises a readable ACCTivateException instead of a COM error.
                Dim SDKProgID As Type = Type.GetTypeFromProgID("SmartVault.Client.SDK")   ' Make sure this DLL is installed.
                Dim UtilsProgID As Type = Type.GetTypeFromProgID("SmartVault.Client.Utils")
                If SDKProgID IsNot Nothing AndAlso UtilsProgID IsNot Nothing Then
                    SDK = CType(Activator.CreateInstance(SDKProgID), Interop.SVault.Client.SDK.ISmartVaultClientSDK)
                    Utils = CType(Activator.CreateInstance(UtilsProgID), Interop.SVault.Client.SDK.Utils.ISmartVaultClientUtils)
                End If
            Catch ex As Exception
                SDK = Nothing
                Utils = Nothing
            End Try

            If SDK Is Nothing OrElse Utils Is Nothing Then
                ' The message depends on whether the company file already has SmartVault settings:
                ' missing settings get one message, a missing client install gets the other.
                If ApplicationType = "" OrElse ApplicationId = "" Then
                    Throw New ACCTivateException("SmartVault is required for attached documents." & ControlChars.NewLine & _
                                                 "https://software.example/smartvault")
                Else
                    Throw New ACCTivateException("SmartVault must be installed for attached documents." & ControlChars.NewLine & _
                                                 "https://help.software.example/link/265")
                End If
            ElseIf ApplicationType <> "" And ApplicationId <> "" Then
                If SDK.ConnectionState = Interop.SVault.Client.SDK.ClientConnectionState.ClientLoggedOff Then
                    Throw New ACCTivateException("Not logged into SmartVault")
                End If
                ' The SDK is unlocked only when both settings exist and the client is logged in.
                SDK.Unlock(ClientID)
            End If
        End Sub

        Public ReadOnly Property Enabled As Boolean
            Get
                ' Only ApplicationId is checked here, while ValidateState requires both values.
                Return ApplicationId <> ""
            End Get
        End Property

    End Class

    Private m_User As User
    Private m_State As SmartVaultState

    Public Sub New(User As User)
        ' The session is needed only to read company settings and is disposed before any
        ' SmartVault call is made.
        Using Session As Session = User.OpenSession(SessionDemand.QuickBooksRead)
            Init(User, New SmartVaultState(Session))
        End Using
    End Sub

    Private Sub New(User As User, State As SmartVaultState)
        Init(User, State)
    End Sub

    ''' <summary>
    ''' Shared by both constructors. It validates the settings and proves a context can be opened,
    ''' so a constructed service is known to have connected at least once.
    ''' </summary>
    Private Sub Init(User As User, State As SmartVaultState)
        Dim Errors As String
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext

        Try
            m_User = User
            m_State = State
            Errors = ValidateState(State)
            If Errors <> "" Then Throw New ACCTivateException(Errors)

            ' Try opening the context.  It must be possible to do this when the object is created, else throw an exception.
            Context = OpenContext()
            ' The context exists only for the connection test; each later operation opens its own.
            Context.Close()

        Catch ex As Exception
            ErrorLog.MsgLog("SmartVaultService.Init", ex, "")
            ' The error is logged and rethrown, so Create and the public constructor still fail
            ' for the caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' An empty return means valid. Both ApplicationType and ApplicationId must be non-empty.
    ''' </summary>
    Private Shared Function ValidateState(State As SmartVaultState) As String
        If State.ApplicationType = "" Or State.ApplicationId = "" Then
            Return "SmartVault must be integrated into the QuickBooks company file to attach documents."
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Create a SmartVaultService object.  If there is a problem, return an error message
    ''' instead of throwing an exception.
    ''' </summary>
    Public Shared Function Create(User As User, ByRef Message As String) As SmartVaultService
        Dim State As SmartVaultState

        ' The SmartVaultState constructor can still throw here, for example when the client is
        ' missing or logged off; Create does not catch that.
        Using Session As Session = User.OpenSession(SessionDemand.QuickBooksRead)
            State = New SmartVaultState(Session)
        End Using

        Message = ValidateState(State)
        If Message <> "" Then
            Return Nothing
        End If

        ' Even with valid settings the private constructor runs Init, which opens a context and
        ' may throw.
        Return New SmartVaultService(User, State)
    End Function

    ''' <summary>
    ''' Writes default SmartVault settings into the company options only when either one is missing,
    ''' so configured companies keep their values. It returns True whenever no exception escapes.
    ''' </summary>
    Public Shared Function Enable(User As User) As Boolean
        Dim Session As Session
        Dim State As SmartVaultState

        Session = User.OpenSession(SessionDemand.QuickBooksRead)
        Try
            State = New SmartVaultState(Session)
            If (State.ApplicationType = "" Or State.ApplicationId = "") Then
                State.ApplicationType = "JaltaLor_v2"
                ' The ApplicationId is the company GUID's string form with the braces removed,
                ' e.g. "{ab-12}" becomes "ab-12".
                State.ApplicationId = Replace(Replace(Common.ToStringGuid(User.Company.GUIDCompany), "{", ""), "}", "")
                Session.Company.SetOption("SmartVault", "ApplicationType", State.ApplicationType)
                Session.Company.SetOption("SmartVault", "ApplicationId", State.ApplicationId)
            End If

            Return True
        Finally
            ' Done in Finally so the session is released even when the state constructor or
            ' SetOption throws.
            If Session IsNot Nothing Then Session.Dispose()
        End Try
    End Function

    Public Shared Function Enabled(User As User) As Boolean
        Using Session As Session = User.OpenSession(SessionDemand.QuickBooksRead)
            Return Session.Company.GetOptionStr("SmartVault", "ApplicationId") <> ""
        End Using
    End Function

    Private ReadOnly Property ApplicationTitle As String
        Get
            Return m_User.CompanyIniInfo.CompanyDescription
        End Get
    End Property

    Private Shared ReadOnly Property ClientID As String
        Get
            Return "YOUR_SMARTVAULT_CLIENT_ID"
        End Get
    End Property

    ''' <summary>
    ''' Returns an open, provisioned context that the caller must Close. If provisioning reports a
    ''' failure, the context is closed here before the exception propagates.
    ''' </summary>
    Private Function OpenContext() As Interop.SVault.Client.SDK.IApplicationContext
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext = Nothing

        Try
            Context = m_State.SDK.Open(m_State.ApplicationType, m_State.ApplicationId, ApplicationTitle)
            Try
                Context.Provision()
                ' A zero association state is accepted. The two failure cases throw; any other
                ' nonzero state is let through.
                If Not Context.AssociationState = 0 Then
                    Select Case Context.AssociationState
                        Case Interop.SVault.Client.SDK.ContextAssociationState.ContextNotProvisioned, _
                            Interop.SVault.Client.SDK.ContextAssociationState.ErrorAssociating
                            Throw New ACCTivateException("Could not connect to SmartVault")
                        Case Interop.SVault.Client.SDK.ContextAssociationState.UnauthorizedAssociation
                            Throw New ACCTivateException("Could not connect to SmartVault due to incorrect login/password")
                    End Select
                End If
            Catch ex As Exception
                ' Closing here means callers never receive, or have to clean up, a context that
                ' failed to provision.
                Context.Close()
                Context = Nothing
                Throw
            End Try
        Catch ex As ThreadAbortException
            If Context IsNot Nothing Then Context.Close()
        End Try
        Return Context
    End Function

    Private Function GetDocument(AttachmentID As String, ExceptionIfNotFound As Boolean) As Interop.SVault.Client.SDK.IContextDocument
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext
        Dim Relationship() As String
        Dim Message As Interop.SVault.Client.SDK.IContextMessage
        Dim Doc As Interop.SVault.Client.SDK.IContextDocument = Nothing

        ' The AttachmentID is expected to hold the document ID, record type and record ID in that
        ' order, as SmartVaultAttachment writes them. Indexes 0 to 2 are read directly.
        Context = OpenContext()
        Try
            Relationship = Common.SplitCSV(AttachmentID)
            Message = Context.CreateMessage()
            Message.SetRecordTypeWithId(Relationship(1), Relationship(2))
            ' The committed message points the context at the owning record; the lookup by
            ' document ID then searches only that record's documents.
            Message.Commit()
            Doc = Context.ContextState.GetDocuments.TryGetById(Relationship(0))
        Finally
            ' The context is closed before the document is used, and the returned document is used
            ' afterwards without it.
            Context.Close()
        End Try
        ' With ExceptionIfNotFound False, a missing document comes back as Nothing instead.
        If ExceptionIfNotFound And Doc Is Nothing Then Throw New ACCTivateException("Attachment not found")
        Return Doc
    End Function

    Public Sub DeleteAttachment(AttachmentID As String) Implements IAttachmentService.DeleteAttachment
        Dim Doc As Interop.SVault.Client.SDK.IContextDocument = GetDocument(AttachmentID, True)

        Doc.Delete()
    End Sub

    Public Function DownloadAttachment(AttachmentID As String) As IAttachment Implements IAttachmentService.DownloadAttachment
        Dim Relationship() As String = Common.SplitCSV(AttachmentID)
        Dim Doc As Interop.SVault.Client.SDK.IContextDocument = GetDocument(AttachmentID, True)

        Return New SmartVaultAttachment(Me, Relationship(1), Relationship(2), Doc)
    End Function

    Public ReadOnly Property Name As String Implements IAttachmentService.Name
        Get
            Return "SmartVault"
        End Get
    End Property

    Public Sub OpenAttachment(AttachmentID As String) Implements IAttachmentService.OpenAttachment
        Dim Doc As Interop.SVault.Client.SDK.IContextDocument = GetDocument(AttachmentID, True)
        If Doc.DocumentState = Interop.SVault.Client.SDK.DocumentState.DocumentAvailable Then
            ' The download page in the URI is swapped for the preview page, so the document opens
            ' in a viewer rather than downloading.
            Dim URI As String = Replace(Doc.DownloadContentUri, "/users/secure/DownloadFile.aspx?", "/users/secure/PreviewFile.aspx?")
            ' Documents in any other state are silently ignored.
            Attachments.RunProgram(URI, "", False)
        End If
    End Sub

    Public Function ListAttachments(DocumentType As String, DocumentID As String) As List(Of IAttachment) Implements IAttachmentService.ListAttachments
        Dim AttachmentList As New List(Of IAttachment)
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext
        Dim Message As Interop.SVault.Client.SDK.IContextMessage
        Dim DocList As Interop.SVault.Client.SDK.IContextDocumentList

        Context = OpenContext()
        Try
            Message = Context.CreateMessage()
            Message.SetRecordTypeWithId(DocumentType, DocumentID)
            Message.Commit()
            ' The document list is taken inside the context, but the loop below runs after Close.
            DocList = Context.ContextState.GetDocuments
        Finally
            Context.Close()
        End Try

        For i As Integer = 0 To DocList.Count - 1
            Dim Doc As Interop.SVault.Client.SDK.IContextDocument = DocList.TryGetByOrdinal(i)
            ' Ordinals with no document are skipped, so the result can be shorter than
            ' DocList.Count.
            If Doc IsNot Nothing Then
                ' Each wrapper gets an AttachmentID built from the document ID plus this
                ' DocumentType and DocumentID, which GetDocument can later split back apart.
                AttachmentList.Add(New SmartVaultAttachment(Me, DocumentType, DocumentID, Doc))
            End If
        Next

        Return AttachmentList
    End Function

    Public Sub UploadAttachment(Attachment As IAttachment) Implements IAttachmentService.UploadAttachment
        ' Only SmartVaultAttachment objects are accepted; any other IAttachment makes CType throw
        ' InvalidCastException.
        Dim SVAttachment As SmartVaultAttachment = CType(Attachment, SmartVaultAttachment)
        Dim Doc As Interop.SVault.Client.SDK.IContextDocument = SVAttachment.Doc
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext
        Dim Message As Interop.SVault.Client.SDK.IContextMessage

        ' A local Filepath means a new upload to the record. Without one, an existing document has
        ' only its name and description updated. With neither, nothing happens.
        If Attachment.Filepath <> "" Then
            Context = OpenContext()
            Try
                Message = Context.CreateMessage()
                Message.SetRecordTypeWithId(Attachment.DocumentType, Attachment.DocumentID)
                Message.Commit()
                Context.AttachDocument(Attachment.Filepath)
            Finally
                Context.Close()
            End Try
        ElseIf Doc IsNot Nothing Then
            Doc.Edit(Attachment.Filename, Attachment.Description)
        End If
    End Sub

    Public Sub DisplayUploadWindow(DocumentType As String, DocumentID As String, DocumentName As String, DocumentNumber As String) Implements IAttachmentServiceUploadWindow.DisplayUploadWindow
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext
        Dim Message As Interop.SVault.Client.SDK.IContextMessage

        Context = OpenContext()
        Try
            Message = Context.CreateMessage()
            Message.SetRecordTypeWithId(DocumentType, DocumentID)
            ' Example: DocumentName "Invoice" and DocumentNumber "1001" suggest the name "1001"
            ' with the text "Attached to Invoice 1001".
            Message.SetSuggestedName(DocumentNumber, "Attached to " & DocumentName & " " & DocumentNumber)
            Message.Commit()
            Context.Attach()
        Finally
            Context.Close()
        End Try
    End Sub

    Public Function UseACCTivateID(DocumentType As String) As Boolean Implements IAttachmentService.UseACCTivateID
        ' Customers and invoices are matched by their QuickBooks ID. Every other record type uses
        ' the ACCTivate ID. The comparison ignores case under the current culture.
        If DocumentType.Equals("Customer", StringComparison.CurrentCultureIgnoreCase) Then
            Return False
        ElseIf DocumentType.Equals("Invoice", StringComparison.CurrentCultureIgnoreCase) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Produces an attachment with no SDK document and no AttachmentID; the caller sets Filepath
    ''' and calls Upload to store it.
    ''' </summary>
    Public Function NewAttachment(DocumentType As String, DocumentID As String) As IAttachment Implements IAttachmentService.NewAttachment
        Return New SmartVaultAttachment(Me, DocumentType, DocumentID)
    End Function

    ''' <summary>
    ''' Unlike OpenContext callers, this returns the toolbar context still open and pointed at the
    ''' model's current record, so the caller owns closing it.
    ''' </summary>
    Friend Function UpdateToolbar(Toolbar As Interop.SVault.Client.SDK.ICustomToolbar, Model As AttachmentsModel) As Interop.SVault.Client.SDK.IApplicationContext
        Dim Context As Interop.SVault.Client.SDK.IApplicationContext
        Dim Message As Interop.SVault.Client.SDK.IContextMessage

        Context = Toolbar.OpenToolbar(m_State.ApplicationType, m_State.ApplicationId, ApplicationTitle)
        Message = Context.CreateMessage()
        ' Uses the model's rule for choosing the record ID, so the toolbar and the attachment list
        ' refer to the same record.
        Message.SetRecordTypeWithId(Model.Location.DocumentType, Model.GetDocumentID(Me))
        Message.Commit()

        Return Context
    End Function

    Friend Shared Function CreateToolbar() As Interop.SVault.Client.SDK.ICustomToolbar
        Dim Toolbar As Interop.SVault.Client.SDK.ICustomToolbar
        Dim Control As UserControl

        Try
            Toolbar = CType(Activator.CreateInstance(Type.GetTypeFromProgID("SmartVault.Toolbar.1")), Interop.SVault.Client.SDK.ICustomToolbar)
        Catch ex As InvalidCastException
            Throw New ApplicationException("Please install a newer version of the SmartVault client.", ex)
        Catch ex As System.Runtime.InteropServices.COMException
            Select Case ex.ErrorCode
                ' Only this one COM error code is turned into a reinstall message; any other COM
                ' error is rethrown unchanged.
                Case -2147221164    ' 80040154
                    Throw New ApplicationException("The SmartVault client is not properly registered.  Please reinstall the SmartVault client.", ex)
                Case Else
                    Throw
            End Select
        End Try
        Toolbar.Unlock(ClientID)
        Control = CType(Toolbar, UserControl)
        ' The control starts hidden, docked to the right with a fixed 58-pixel width; the height
        ' may grow but is never less than 50.
        Control.Visible = False
        Control.Location = New System.Drawing.Point(626, 0)
        Control.Size = New System.Drawing.Size(58, 406)
        Control.Dock = System.Windows.Forms.DockStyle.Right
        Control.Margin = New System.Windows.Forms.Padding(0)
        Control.MaximumSize = New System.Drawing.Size(58, 9999)
        Control.MinimumSize = New System.Drawing.Size(58, 50)
        Control.Name = "Toolbar"
        Control.TabIndex = 0
        Return Toolbar
    End Function

End Class

''' <summary>
'''    Base functions to interface with all attached document types.  This class
''' defines properties and methods for all of the supported document types.  Depending
''' on the AttachmentsService, the details and functionality may vary.
''' </summary>
Public MustInherit Class Attachment
    Implements IAttachment

    ''' <summary>
    ''' Protected fields so that subclasses can fill them in their constructors without going
    ''' through the overridable setters.
    ''' </summary>
    Protected m_Service As IAttachmentService
    Protected m_AttachmentID As String
    Protected m_DocumentType As String
    Protected m_DocumentID As String
    Protected m_Filename As String
    Protected m_Title As String
    Protected m_Description As String
    Protected m_CreationDate As Nullable(Of DateTime)
    Protected m_ModificationDate As Nullable(Of DateTime)
    Protected m_Filepath As String

    ''' <summary>
    '''    Unique ID to an attached document.
    ''' </summary>
    Public Overridable ReadOnly Property AttachmentID As String Implements IAttachment.AttachmentID
        Get
            Return m_AttachmentID
        End Get
    End Property

    ''' <summary>
    '''    The service that retrieved the attached document.
    ''' </summary>
    Public Overridable ReadOnly Property AttachmentService As IAttachmentService Implements IAttachment.AttachmentService
        Get
            Return m_Service
        End Get
    End Property

    ''' <summary>
    '''    Date the attached document was created.
    ''' </summary>
    Public Overridable Property CreationDate As Nullable(Of DateTime) Implements IAttachment.CreationDate
        Get
            Return m_CreationDate
        End Get
        Set(value As Nullable(Of DateTime))
            m_CreationDate = value
        End Set
    End Property

    ''' <summary>
    '''    Descriptions for the attached document.
    ''' </summary>
    Public Overridable Property Description As String Implements IAttachment.Description
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property

    ''' <summary>
    '''    Database ID for which the attached document belongs.
    ''' </summary>
    Public Overridable Property DocumentID As String Implements IAttachment.DocumentID
        Get
            Return m_DocumentID
        End Get
        Set(value As String)
            m_DocumentID = value
        End Set
    End Property

    ''' <summary>
    '''    Attached document database type.
    ''' </summary>
    Public Overridable Property DocumentType As String Implements IAttachment.DocumentType
        Get
            Return m_DocumentType
        End Get
        Set(value As String)
            m_DocumentType = value
        End Set
    End Property

    ''' <summary>
    '''    Filename of the attached document, without a path.
    ''' </summary>
    Public Overridable Property Filename As String Implements IAttachment.Filename
        Get
            Return m_Filename
        End Get
        Set(value As String)
            m_Filename = value
        End Set
    End Property

    ''' <summary>
    '''    Path to the local system file of the attached file, if it is to be added to the service.
    ''' </summary>
    Public Property Filepath As String Implements IAttachment.Filepath
        Get
            Return m_Filepath
        End Get
        Set(value As String)
            m_Filepath = value
        End Set
    End Property

    ''' <summary>
    '''    The date the attached document was last modified.
    ''' </summary>
    Public Overridable Property ModificationDate As Nullable(Of DateTime) Implements IAttachment.ModificationDate
        Get
            Return m_ModificationDate
        End Get
        Set(value As Nullable(Of DateTime))
            m_ModificationDate = value
        End Set
    End Property

    ''' <summary>
    '''    Title of the attached document.
    ''' </summary>
    Public Overridable Property Title As String Implements IAttachment.Title
        Get
            Return m_Title
        End Get
        Set(value As String)
            m_Title = value
        End Set
    End Property

    ''' <summary>
    '''    Save the attached document under the specified path.
    ''' </summary>
    Public Overridable Sub SaveAs(Filepath As String) Implements IAttachment.SaveAs
        ' The base copy works only for an attachment backed by a local file; otherwise nothing is
        ' saved. File.Copy with overwrite False throws if the target already exists.
        If Me.Filepath <> "" Then
            System.IO.File.Copy(Me.Filepath, Filepath, False)
        End If
    End Sub

    ''' <summary>
    ''' Delete this Attached File from its Service
    ''' </summary>
    Public Overridable Sub Delete() Implements IAttachment.Delete
        ' Delegates to the service using the packed AttachmentID, so an attachment that was never
        ' uploaded has no ID to delete.
        AttachmentService.DeleteAttachment(AttachmentID)
    End Sub

    ''' <summary>
    ''' Open this Attachment in a new window
    ''' </summary>
    Public Overridable Sub Open() Implements IAttachment.Open
        AttachmentService.OpenAttachment(AttachmentID)
    End Sub

    ''' <summary>
    '''    Indicates whether the attached document can be deleted.
    ''' </summary>
    Public Overridable ReadOnly Property CanDelete As Boolean Implements IAttachment.CanDelete
        Get
            ' Defaults to False; SmartVaultAttachment allows deleting and editing only when it
            ' wraps an SDK document that permits it.
            Return False
        End Get
    End Property

    ''' <summary>
    '''    Indicates whether the attached document can be modified.
    ''' </summary>
    Public Overridable ReadOnly Property CanEdit As Boolean Implements IAttachment.CanEdit
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Upload this Attachment to its Service
    ''' </summary>
    Public Sub Upload() Implements IAttachment.Upload
        ' The service decides from Filepath and the wrapped document whether this is a new upload
        ' or an edit.
        AttachmentService.UploadAttachment(Me)
    End Sub

End Class

''' <summary>
'''    Class that stores the attached file from SmartVault
''' </summary>
<CLSCompliant(False)> Public Class SmartVaultAttachment
    Inherits Attachment

    Protected m_Doc As Interop.SVault.Client.SDK.IContextDocument

    ''' <summary>
    ''' Used for new uploads. Doc and AttachmentID stay Nothing until the attachment is listed again
    ''' after upload.
    ''' </summary>
    Friend Sub New(Service As SmartVaultService, DocumentType As String, DocumentID As String)
        m_Service = Service
        m_DocumentType = DocumentType
        m_DocumentID = DocumentID
    End Sub

    Friend Sub New(Service As SmartVaultService, DocumentType As String, DocumentID As String, Doc As Interop.SVault.Client.SDK.IContextDocument)
        ' IDParts(2) declares three slots, indexes 0 to 2, holding document ID, record type and
        ' record ID.
        Dim IDParts(2) As String
        m_Service = Service
        IDParts(0) = Doc.Id
        IDParts(1) = DocumentType
        IDParts(2) = DocumentID
        m_AttachmentID = Common.JoinCSV(IDParts)
        m_DocumentType = DocumentType
        m_DocumentID = DocumentID
        m_Filename = Doc.Name
        ' The SDK document supplies no separate title, so Title stays empty for listed documents.
        m_Title = ""
        m_Description = Doc.Description
        m_CreationDate = Doc.CreatedOn
        m_ModificationDate = Doc.ModifiedOn

        m_Doc = Doc
    End Sub

    Friend ReadOnly Property Doc As Interop.SVault.Client.SDK.IContextDocument
        Get
            Return m_Doc
        End Get
    End Property

    Public Overrides Sub SaveAs(Filepath As String)
        If m_Doc IsNot Nothing Then
            ' Listed documents are saved through the SDK; an unsaved one falls back to copying its
            ' local file.
            m_Doc.SaveAs(Filepath, Nothing)
        Else
            MyBase.SaveAs(Filepath)
        End If
    End Sub

    Public Overrides ReadOnly Property CanDelete As Boolean
        Get
            ' Both capabilities need a wrapped SDK document, so new, unsaved attachments report
            ' False.
            Return m_Doc IsNot Nothing AndAlso m_Doc.CanDelete
        End Get
    End Property

    Public Overrides ReadOnly Property CanEdit As Boolean
        Get
            Return m_Doc IsNot Nothing AndAlso m_Doc.CanEdit
        End Get
    End Property

End Class

End Namespace
