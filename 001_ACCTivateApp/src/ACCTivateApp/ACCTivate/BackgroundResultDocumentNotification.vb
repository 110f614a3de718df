' Carries the outcome of a background task as a notification object: the task, whether a document
' was created, its document type, an array of GUID link strings and a message. All values are
' supplied once through the constructor and then exposed only through read-only interface
' properties, so the object does not change its fields after construction.
Namespace ACCTivateApp.ACCTivate
    Public Class BackgroundResultDocumentNotification
        Implements ACCTivateApp.ACCTivateAppInterfaces.IBackgroundResultDocumentNotification
        ''' <summary>
        ''' Fields are Protected so derived classes can read or replace them, since the public
        ''' properties offer no setters.
        ''' </summary>
        Protected m_Task As ACCTivateApp.ACCTivateAppInterfaces.IBackgroundTask
        Protected m_Created As Boolean
        Protected m_DocType As String
        Protected m_GUIDLinks() As String
        Protected m_Message As String

        ''' <summary>
        ''' Arguments are stored without checks, so Nothing passes straight through to the matching
        ''' property.
        ''' </summary>
        Public Sub New(Task As ACCTivateApp.ACCTivateAppInterfaces.IBackgroundTask, Created As Boolean, DocType As String, GUIDLinks() As String, Message As String)
            m_Task = Task
            m_Created = Created
            m_DocType = DocType
            ' Arrays are reference types, so this keeps the caller's array itself and not a copy.
            m_GUIDLinks = GUIDLinks
            m_Message = Message
        End Sub

        Public ReadOnly Property Created As Boolean Implements ACCTivateAppInterfaces.IBackgroundResultDocumentNotification.Created
            Get
                Return m_Created
            End Get
        End Property

        Public ReadOnly Property Task As ACCTivateAppInterfaces.IBackgroundTask Implements ACCTivateAppInterfaces.IBackgroundResultDocumentNotification.Task
            Get
                Return m_Task
            End Get
        End Property

        Public ReadOnly Property DocType As String Implements ACCTivateAppInterfaces.IBackgroundResultDocumentNotification.DocType
            Get
                Return m_DocType
            End Get
        End Property

        ''' <summary>
        ''' Returns the same array instance stored by the constructor, so changing its elements
        ''' changes what every later reader sees.
        ''' </summary>
        Public ReadOnly Property GUIDLinks As String() Implements ACCTivateAppInterfaces.IBackgroundResultDocumentNotification.GUIDLinks
            Get
                Return m_GUIDLinks
            End Get
        End Property

        Public ReadOnly Property Message As String Implements ACCTivateAppInterfaces.IBackgroundResultDocumentNotification.Message
            Get
                Return m_Message
            End Get
        End Property
    End Class
End Namespace
