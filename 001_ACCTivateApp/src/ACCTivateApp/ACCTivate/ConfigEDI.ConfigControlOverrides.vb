' Adapts the shared configuration control to EDI settings by overriding its caption,
' toolbar-button properties, entry locking and load/save hooks. Each button setter passes the
' value to the base class first, then runs EDI-specific follow-up work. That work is partner
' creation for New and Copy, an edit-mode refresh for Edit, or a reset of the button layout for
' Save and Undo. Loading and saving go to Config_LoadAll and Config_SaveAll. The User setter
' builds the EDIShared helper kept in m_EDI.
Namespace ACCTivateApp.ACCTivate
Partial Public Class ConfigEDI
    Inherits ConfigControl

#Region "Properites"
#End Region ' Properites

#Region "Overrides"
    Protected Overrides ReadOnly Property ConfigCaption() As String
        Get
            Return "ConfigEDI"
        End Get
    End Property

    Public Overrides Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
            ' Enabling the control reapplies the same button layout used after Save and Undo.
            ' Disabling leaves the buttons in whatever state they were in.
            If Value Then
                SetButtons(True, True, True, True, False, False, True, False)
            End If
        End Set
    End Property

    Public Overrides Property NewButton() As Boolean
        Get
            Return MyBase.NewButton
        End Get
        Set(ByVal Value As Boolean)
            MyBase.NewButton = Value
            ' New and Copy share Partner_CreateNew. False here starts a blank partner, while the
            ' Copy setter passes True.
            Partner_CreateNew(False)
        End Set
    End Property

    Public Overrides Property CopyButton() As Boolean
        Get
            Return MyBase.CopyButton
        End Get
        Set(ByVal Value As Boolean)
            MyBase.CopyButton = Value
            Partner_CreateNew(True)
        End Set
    End Property

    Public Overrides Property EditButton() As Boolean
        Get
            Return MyBase.EditButton
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EditButton = Value
            ' Config_EditModeOverrides runs after the base setter, so the EDI-specific adjustments
            ' are applied on top of the base edit-mode changes.
            Config_EditModeOverrides()
        End Set
    End Property

    Public Overrides Property SaveButton() As Boolean
        Get
            Return MyBase.SaveButton
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SaveButton = Value
            SetButtons(True, True, True, True, False, False, True, False)
        End Set
    End Property

    Public Overrides Property UndoButton() As Boolean
        Get
            Return MyBase.UndoButton
        End Get
        Set(ByVal Value As Boolean)
            ' Confirmation is only asked while editing. Cancel exits before the base undo, so
            ' nothing is reverted and the buttons keep their edit-mode state. {0} is filled with a
            ' newline twice, which leaves a blank line in the message.
            If InEditMode() AndAlso MessageBox.Show("This will cause all unsaved changes on all tabs to be lost.{0}{0}Click Ok to Continue with Undo, or Cancel to continue Editing.".FormatWith(Environment.NewLine), TITLE_EDI_CONFIG, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then Exit Property
            MyBase.UndoButton = Value
            SetButtons(True, True, True, True, False, False, True, False)
        End Set
    End Property

    Public Overrides Property PrintButton() As Boolean
        Get
            Return MyBase.PrintButton
        End Get
        Set(ByVal Value As Boolean)
            MyBase.PrintButton = Value
        End Set
    End Property

    Public Overrides Property RefreshButton() As Boolean
        Get
            Return MyBase.RefreshButton
        End Get
        Set(ByVal Value As Boolean)
            MyBase.RefreshButton = Value
        End Set
    End Property

    Public Overrides Property TestMode() As Boolean
        Get
            Return MyBase.TestMode
        End Get
        Set(ByVal value As Boolean)
            MyBase.TestMode = value
        End Set
    End Property

    Public Overrides Property User() As ACCTivateAppInterfaces.IUser
        Get
            Return MyBase.User
        End Get
        Set(ByVal Value As ACCTivateAppInterfaces.IUser)
            MyBase.User = Value
            ' A new EDIShared is built for each non-null user. Assigning Nothing keeps the
            ' previous m_EDI.
            If Value IsNot Nothing Then m_EDI = New EDI.EDIShared(Value)
        End Set
    End Property

    Public Overrides Property hwndMain() As Integer
        Get
            Return MyBase.hwndMain
        End Get
        Set(ByVal Value As Integer)
            MyBase.hwndMain = Value
        End Set
    End Property

    Public Overloads Sub Resize()
        MyBase.Resize()
    End Sub

    Protected Overrides Sub LockEntry()
        MyBase.LockEntry()
        ' Runs after the base lock so the EDI-specific control states are not overwritten by it.
        Config_EditModeOverrides()
    End Sub

    Protected Overrides Sub UnlockEntry()
        MyBase.UnlockEntry()
        Config_EditModeOverrides()

    End Sub

    Protected Overrides Sub GetConfigInfo()
        ' The background colour is set before the settings are loaded.
        BackColor = AcctivateColors.Control()

        Config_LoadAll()
    End Sub

    Protected Overrides Sub SaveConfigInfo()
        Config_SaveAll()
    End Sub

    Public Overrides Function Validate() As String
        Return MyBase.Validate()
    End Function

#End Region ' Overrides

End Class
End Namespace
