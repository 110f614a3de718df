Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Base of the Config* panels that the host shows in its configuration window. The host hands in
''' the user, then presses its toolbar buttons by setting the *Button properties; reading one
''' tells whether that button is enabled. A panel reads its settings in GetConfigInfo when it
''' loads, stays locked until Edit (or New/Copy) is pressed, and writes them in SaveConfigInfo.
''' </summary>
Public Class ConfigControl
    Inherits UserControlAcct

    Private m_User As ACCTivateAppInterfaces.IUser
    Private m_hwndMain As Integer
    Private m_TestMode As Boolean
    Private m_EditMode As Boolean
    ''' <summary>New, Copy, Edit, Print, Save, Undo, Refresh and Delete, in SetButtons' order.</summary>
    Private m_Buttons() As Boolean = {True, True, True, True, False, False, True, False}

    Protected Overridable ReadOnly Property ConfigCaption() As String
        Get
            Return Name
        End Get
    End Property

    Public Overridable Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    Public Overridable Property NewButton() As Boolean
        Get
            Return m_Buttons(0)
        End Get
        Set(ByVal Value As Boolean)
            Edit_Begin()
        End Set
    End Property

    Public Overridable Property CopyButton() As Boolean
        Get
            Return m_Buttons(1)
        End Get
        Set(ByVal Value As Boolean)
            Edit_Begin()
        End Set
    End Property

    Public Overridable Property EditButton() As Boolean
        Get
            Return m_Buttons(2)
        End Get
        Set(ByVal Value As Boolean)
            Edit_Begin()
        End Set
    End Property

    Public Overridable Property PrintButton() As Boolean
        Get
            Return m_Buttons(3)
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Saves only when Validate finds nothing wrong; otherwise its message is shown and editing
    ''' goes on.
    ''' </summary>
    Public Overridable Property SaveButton() As Boolean
        Get
            Return m_Buttons(4)
        End Get
        Set(ByVal Value As Boolean)
            Dim Message As String = Validate()
            If Message <> "" Then
                MessageBox.Show(Message, ConfigCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Property
            End If
            SaveConfigInfo()
            Edit_End()
        End Set
    End Property

    Public Overridable Property UndoButton() As Boolean
        Get
            Return m_Buttons(5)
        End Get
        Set(ByVal Value As Boolean)
            GetConfigInfo()
            Edit_End()
        End Set
    End Property

    Public Overridable Property RefreshButton() As Boolean
        Get
            Return m_Buttons(6)
        End Get
        Set(ByVal Value As Boolean)
            If Not m_EditMode Then GetConfigInfo()
        End Set
    End Property

    Public Overridable Property TestMode() As Boolean
        Get
            Return m_TestMode
        End Get
        Set(ByVal Value As Boolean)
            m_TestMode = Value
        End Set
    End Property

    Public Overridable Property User() As ACCTivateAppInterfaces.IUser
        Get
            Return m_User
        End Get
        Set(ByVal Value As ACCTivateAppInterfaces.IUser)
            m_User = Value
        End Set
    End Property

    ''' <summary>
    ''' The host's main window handle, kept for the panel's own dialogs.
    ''' </summary>
    Public Overridable Property hwndMain() As Integer
        Get
            Return m_hwndMain
        End Get
        Set(ByVal Value As Integer)
            m_hwndMain = Value
        End Set
    End Property

    ''' <summary>
    ''' The host calls this after it has resized the panel's container.
    ''' </summary>
    Public Shadows Sub Resize()
        PerformLayout()
    End Sub

    ''' <summary>
    ''' An empty string when the entries may be saved, else the message to show.
    ''' </summary>
    Public Overridable Shadows Function Validate() As String
        Return ""
    End Function

    Protected Overridable Sub GetConfigInfo()
    End Sub

    Protected Overridable Sub SaveConfigInfo()
    End Sub

    ''' <summary>
    ''' Makes the entry fields read-only; lists, tabs and buttons stay usable.
    ''' </summary>
    Protected Overridable Sub LockEntry()
        m_EditMode = False
        SetEntryEnabled(Me, False)
    End Sub

    Protected Overridable Sub UnlockEntry()
        m_EditMode = True
        SetEntryEnabled(Me, True)
    End Sub

    Protected Function InEditMode() As Boolean
        Return m_EditMode
    End Function

    Protected Sub SetButtons(ByVal NewButton As Boolean, ByVal CopyButton As Boolean, ByVal EditButton As Boolean, ByVal PrintButton As Boolean,
                             ByVal SaveButton As Boolean, ByVal UndoButton As Boolean, ByVal RefreshButton As Boolean, ByVal DeleteButton As Boolean)
        m_Buttons = {NewButton, CopyButton, EditButton, PrintButton, SaveButton, UndoButton, RefreshButton, DeleteButton}
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If m_User IsNot Nothing Then
            GetConfigInfo()
            LockEntry()
        End If
    End Sub

    Private Sub Edit_Begin()
        UnlockEntry()
        SetButtons(False, False, False, False, True, True, False, False)
    End Sub

    Private Sub Edit_End()
        LockEntry()
        SetButtons(True, True, True, True, False, False, True, False)
    End Sub

    Private Shared Sub SetEntryEnabled(ByVal Parent As Control, ByVal Value As Boolean)
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is TextBoxBase Then
                DirectCast(Child, TextBoxBase).ReadOnly = Not Value
            ElseIf TypeOf Child Is CheckBox OrElse TypeOf Child Is ComboBox Then
                Child.Enabled = Value
            ElseIf TypeOf Child Is DataGridView Then
                DirectCast(Child, DataGridView).ReadOnly = Not Value
            Else
                SetEntryEnabled(Child, Value)
            End If
        Next
    End Sub

End Class
End Namespace
