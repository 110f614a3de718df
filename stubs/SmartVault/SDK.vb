' Stand-in for the SmartVault client SDK interop (Interop.SVault.Client.SDK), the desktop client of
' a document vault service that cannot be had here. The vault is a local folder: one folder per
' application and record, one folder per document holding its file and its description.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Interop.SVault.Client.SDK

    Public Enum ClientConnectionState
        ClientLoggedOff
        ClientLoggedOn
    End Enum

    Public Enum ContextAssociationState
        Associated = 0
        ContextNotProvisioned
        ErrorAssociating
        UnauthorizedAssociation
    End Enum

    Public Enum DocumentState
        DocumentAvailable
        DocumentNotAvailable
    End Enum

    Public Interface ISmartVaultClientSDK
        ReadOnly Property ConnectionState As ClientConnectionState
        Sub Unlock(ByVal ClientID As String)
        Function Open(ByVal ApplicationType As String, ByVal ApplicationId As String, ByVal ApplicationTitle As String) As IApplicationContext
    End Interface

    Public Interface ICustomToolbar
        Sub Unlock(ByVal ClientID As String)
        Function OpenToolbar(ByVal ApplicationType As String, ByVal ApplicationId As String, ByVal ApplicationTitle As String) As IApplicationContext
    End Interface

    Public Interface IApplicationContext
        ReadOnly Property AssociationState As ContextAssociationState
        ReadOnly Property ContextState As IContextState
        Sub Provision()
        Function CreateMessage() As IContextMessage
        Sub AttachDocument(ByVal Filepath As String)
        Sub Attach()
        Sub Close()
    End Interface

    Public Interface IContextState
        Function GetDocuments() As IContextDocumentList
    End Interface

    Public Interface IContextMessage
        Sub SetRecordTypeWithId(ByVal RecordType As String, ByVal RecordId As String)
        Sub SetSuggestedName(ByVal Name As String, ByVal Description As String)
        Sub Commit()
    End Interface

    Public Interface IContextDocumentList
        ReadOnly Property Count As Integer
        Function TryGetByOrdinal(ByVal Ordinal As Integer) As IContextDocument
        Function TryGetById(ByVal Id As String) As IContextDocument
    End Interface

    Public Interface IContextDocument
        ReadOnly Property Id As String
        ReadOnly Property Name As String
        ReadOnly Property Description As String
        ReadOnly Property CreatedOn As Date
        ReadOnly Property ModifiedOn As Date
        ReadOnly Property DocumentState As DocumentState
        ReadOnly Property DownloadContentUri As String
        ReadOnly Property CanDelete As Boolean
        ReadOnly Property CanEdit As Boolean
        Sub Delete()
        Sub Edit(ByVal Name As String, ByVal Description As String)
        Sub SaveAs(ByVal Filepath As String, ByVal Options As Object)
    End Interface

    ''' <summary>The vault's folder: LocalApplicationData\SmartVault, or SMARTVAULT_FOLDER when set.</summary>
    Friend Module Vault
        Public Function Root() As String
            Dim Folder As String = Environment.GetEnvironmentVariable("SMARTVAULT_FOLDER")
            If String.IsNullOrEmpty(Folder) Then Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SmartVault")
            Return Folder
        End Function

        Public Function SafeName(ByVal Name As String) As String
            For Each C As Char In Path.GetInvalidFileNameChars
                Name = Name.Replace(C, "_"c)
            Next
            Return Name
        End Function
    End Module

    <ProgId("SmartVault.Client.SDK")>
    Public Class SmartVaultClientSDK
        Implements ISmartVaultClientSDK

        Public ReadOnly Property ConnectionState As ClientConnectionState Implements ISmartVaultClientSDK.ConnectionState
            Get
                ' The state is always ClientLoggedOn, so callers never see ClientLoggedOff, which
                ' the SmartVault client can report when no one is signed in.
                Return ClientConnectionState.ClientLoggedOn
            End Get
        End Property

        Public Sub Unlock(ByVal ClientID As String) Implements ISmartVaultClientSDK.Unlock
        End Sub

        Public Function Open(ByVal ApplicationType As String, ByVal ApplicationId As String, ByVal ApplicationTitle As String) As IApplicationContext Implements ISmartVaultClientSDK.Open
            Return New ApplicationContext(Path.Combine(Root, SafeName(ApplicationType), SafeName(ApplicationId)))
        End Function
    End Class

    <ProgId("SmartVault.Toolbar.1")>
    Public Class CustomToolbar
        Inherits UserControl
        Implements ICustomToolbar

        Public Sub Unlock(ByVal ClientID As String) Implements ICustomToolbar.Unlock
        End Sub

        Public Function OpenToolbar(ByVal ApplicationType As String, ByVal ApplicationId As String, ByVal ApplicationTitle As String) As IApplicationContext Implements ICustomToolbar.OpenToolbar
            ' Nothing is drawn by this control; it only opens a context through
            ' SmartVaultClientSDK.Open, whereas the SmartVault toolbar control shows a toolbar.
            Return New SmartVaultClientSDK().Open(ApplicationType, ApplicationId, ApplicationTitle)
        End Function
    End Class

    Friend Class ApplicationContext
        Implements IApplicationContext, IContextState

        Private ReadOnly m_Folder As String
        Private m_State As ContextAssociationState = ContextAssociationState.ContextNotProvisioned
        Friend RecordFolder As String
        Friend SuggestedName As String = ""
        Friend SuggestedDescription As String = ""

        Public Sub New(ByVal Folder As String)
            m_Folder = Folder
        End Sub

        Public ReadOnly Property AssociationState As ContextAssociationState Implements IApplicationContext.AssociationState
            Get
                Return m_State
            End Get
        End Property

        Public ReadOnly Property ContextState As IContextState Implements IApplicationContext.ContextState
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Provisioning only creates the local folder and always succeeds, so ErrorAssociating and
        ''' UnauthorizedAssociation never occur here, although the vault service can report them.
        ''' </summary>
        Public Sub Provision() Implements IApplicationContext.Provision
            Directory.CreateDirectory(m_Folder)
            m_State = ContextAssociationState.Associated
        End Sub

        Public Function CreateMessage() As IContextMessage Implements IApplicationContext.CreateMessage
            Return New ContextMessage(Me, m_Folder)
        End Function

        Private Function RequireRecord() As String
            If RecordFolder Is Nothing Then Throw New InvalidOperationException("No record is selected.")
            Return RecordFolder
        End Function

        Public Sub AttachDocument(ByVal Filepath As String) Implements IApplicationContext.AttachDocument
            Dim DocFolder As String = Path.Combine(RequireRecord, Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(DocFolder)
            File.Copy(Filepath, Path.Combine(DocFolder, Path.GetFileName(Filepath)))
            File.WriteAllText(Path.Combine(DocFolder, ContextDocument.DescriptionFile), SuggestedDescription)
        End Sub

        ''' <summary>Asks for a file and attaches it to the record.</summary>
        Public Sub Attach() Implements IApplicationContext.Attach
            Using Dialog As New OpenFileDialog With {.Title = If(SuggestedName = "", "Attach", SuggestedName)}
                If Dialog.ShowDialog = DialogResult.OK Then AttachDocument(Dialog.FileName)
            End Using
        End Sub

        Public Sub Close() Implements IApplicationContext.Close
        End Sub

        Public Function GetDocuments() As IContextDocumentList Implements IContextState.GetDocuments
            Dim List As New ContextDocumentList
            If Directory.Exists(RequireRecord) Then
                For Each DocFolder As String In Directory.GetDirectories(RecordFolder).OrderBy(Function(F) Directory.GetCreationTimeUtc(F))
                    List.Documents.Add(New ContextDocument(DocFolder))
                Next
            End If
            Return List
        End Function
    End Class

    Friend Class ContextMessage
        Implements IContextMessage

        Private ReadOnly m_Context As ApplicationContext
        Private ReadOnly m_Folder As String
        Private m_Record As String
        Private m_Name As String = ""
        Private m_Description As String = ""

        Public Sub New(ByVal Context As ApplicationContext, ByVal Folder As String)
            m_Context = Context
            m_Folder = Folder
        End Sub

        Public Sub SetRecordTypeWithId(ByVal RecordType As String, ByVal RecordId As String) Implements IContextMessage.SetRecordTypeWithId
            m_Record = Path.Combine(m_Folder, SafeName(RecordType), SafeName(RecordId))
        End Sub

        Public Sub SetSuggestedName(ByVal Name As String, ByVal Description As String) Implements IContextMessage.SetSuggestedName
            m_Name = Name
            m_Description = Description
        End Sub

        Public Sub Commit() Implements IContextMessage.Commit
            m_Context.RecordFolder = m_Record
            m_Context.SuggestedName = m_Name
            m_Context.SuggestedDescription = m_Description
        End Sub
    End Class

    Friend Class ContextDocumentList
        Implements IContextDocumentList
        Friend ReadOnly Documents As New List(Of ContextDocument)

        Public ReadOnly Property Count As Integer Implements IContextDocumentList.Count
            Get
                Return Documents.Count
            End Get
        End Property

        Public Function TryGetByOrdinal(ByVal Ordinal As Integer) As IContextDocument Implements IContextDocumentList.TryGetByOrdinal
            Return If(Ordinal >= 0 AndAlso Ordinal < Documents.Count, Documents(Ordinal), Nothing)
        End Function

        Public Function TryGetById(ByVal Id As String) As IContextDocument Implements IContextDocumentList.TryGetById
            Return Documents.FirstOrDefault(Function(D) D.Id = Id)
        End Function
    End Class

    Friend Class ContextDocument
        Implements IContextDocument
        Friend Const DescriptionFile As String = "description.txt"
        Private ReadOnly m_Folder As String

        Public Sub New(ByVal Folder As String)
            m_Folder = Folder
        End Sub

        Private ReadOnly Property FilePath As String
            Get
                Return Directory.GetFiles(m_Folder).FirstOrDefault(Function(F) Path.GetFileName(F) <> DescriptionFile)
            End Get
        End Property

        Public ReadOnly Property Id As String Implements IContextDocument.Id
            Get
                Return Path.GetFileName(m_Folder)
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IContextDocument.Name
            Get
                Return Path.GetFileName(FilePath)
            End Get
        End Property

        Public ReadOnly Property Description As String Implements IContextDocument.Description
            Get
                Dim F As String = Path.Combine(m_Folder, DescriptionFile)
                Return If(File.Exists(F), File.ReadAllText(F), "")
            End Get
        End Property

        Public ReadOnly Property CreatedOn As Date Implements IContextDocument.CreatedOn
            Get
                Return File.GetCreationTime(FilePath)
            End Get
        End Property

        Public ReadOnly Property ModifiedOn As Date Implements IContextDocument.ModifiedOn
            Get
                Return File.GetLastWriteTime(FilePath)
            End Get
        End Property

        Public ReadOnly Property DocumentState As DocumentState Implements IContextDocument.DocumentState
            Get
                Return If(FilePath Is Nothing, DocumentState.DocumentNotAvailable, DocumentState.DocumentAvailable)
            End Get
        End Property

        Public ReadOnly Property DownloadContentUri As String Implements IContextDocument.DownloadContentUri
            Get
                ' The address is a file: URI for the local copy, not an address on the vault
                ' service to download from.
                Return New Uri(FilePath).AbsoluteUri
            End Get
        End Property

        Public ReadOnly Property CanDelete As Boolean Implements IContextDocument.CanDelete
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property CanEdit As Boolean Implements IContextDocument.CanEdit
            Get
                Return True
            End Get
        End Property

        Public Sub Delete() Implements IContextDocument.Delete
            Directory.Delete(m_Folder, True)
        End Sub

        Public Sub Edit(ByVal Name As String, ByVal Description As String) Implements IContextDocument.Edit
            Dim Current As String = FilePath
            If Name <> "" AndAlso Name <> Path.GetFileName(Current) Then File.Move(Current, Path.Combine(m_Folder, SafeName(Name)))
            File.WriteAllText(Path.Combine(m_Folder, DescriptionFile), If(Description, ""))
        End Sub

        Public Sub SaveAs(ByVal Filepath As String, ByVal Options As Object) Implements IContextDocument.SaveAs
            File.Copy(Me.FilePath, Filepath, True)
        End Sub
    End Class

End Namespace

Namespace Interop.SVault.Client.SDK.Utils

    Public Interface ISmartVaultClientUtils
    End Interface

    <ProgId("SmartVault.Client.Utils")>
    Public Class SmartVaultClientUtils
        Implements ISmartVaultClientUtils
    End Class

End Namespace
