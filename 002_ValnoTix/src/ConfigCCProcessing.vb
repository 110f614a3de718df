' Lets the user choose a company's credit card processor and set it up, either by entering
' Authorize.Net credentials or by connecting an Intuit Payments account through OAuth2.
' GetConfigInfo loads the stored processor and credentials from company options into fields and
' controls, and SaveConfigInfo writes them back. The field m_CCProcessor is the shared state: the
' configure, remove and disconnect handlers change it, and ShowPanel derives from it which panel
' is visible. Connecting to Intuit only fills fields and marks them changed for the next save,
' while disconnecting revokes the token and saves at once.
Imports ACCTivateApp

''' <summary>
''' The three GUID constants below fix the COM identity of the class, its interface and its events.
''' </summary>
<ComClass(ConfigCCProcessing.ClassId, ConfigCCProcessing.InterfaceId, ConfigCCProcessing.EventsId)>
<System.Drawing.ToolboxBitmap(GetType(ConfigCCProcessing))>
Public Class ConfigCCProcessing
    Inherits ACCTivateApp.ACCTivate.ConfigControl
    ''' <summary>
    ''' Currently selected processor; every handler that changes it calls ShowPanel afterwards so
    ''' the visible panel follows it.
    ''' </summary>
    Private m_CCProcessor As ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor
    ''' <summary>
    ''' Kept as a field only so LockEntry can cancel its listener while a connect attempt is still
    ''' waiting for the browser.
    ''' </summary>
    Private _oOAuth As ACCTivate.OAuth2Client
    Private _IntuitRealmID As String
    Private _IntuitRefreshToken As String
    ''' <summary>
    ''' Drives which Intuit controls ShowPanel displays (connect link and button versus status label
    ''' and disconnect button).
    ''' </summary>
    Private _IntuitConnected As Boolean
    ''' <summary>
    ''' Set only by a connect or disconnect; SaveConfigInfo rewrites the stored Intuit realm and
    ''' token for the Intuit processor only when this is True.
    ''' </summary>
    Private _IntuitChanged As Boolean
#Region "COM GUIDs"
    Public Const ClassId As String = "0036FD64-E767-41A8-BBBB-9593ACF96165"
    Public Const InterfaceId As String = "1DD5DEAF-3676-4395-9715-EA938E3B6310"
    Public Const EventsId As String = "495A49AC-C120-4650-B1EA-17828ADF094A"
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Used after browser authorization to bring the application's main window back to the front.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Boolean
    ''' <summary>
    ''' Pairs a display name with its enum value; a list of these is bound to the processor combo
    ''' box through DisplayMember and ValueMember.
    ''' </summary>
    Private Class CCProcessors
        Public Property Name As String
        Public Property Value As ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor
        Public Sub New(Name As String, Value As ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Class
#End Region
#Region "User behavior variables/properties"


#End Region

    ''' <summary>
    '''   Constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    ''' <summary>
    '''   Caption for config screen header.
    ''' </summary>
    ''' <value>A String containing the caption for the config screen header.</value>
    ''' <returns>A String containing the caption for the config screen header.</returns>
    Protected Overrides ReadOnly Property ConfigCaption() As String
        Get
            Return "Credit Card Processing"
        End Get
    End Property


    ''' <summary>
    '''   Get configuration info (from database, etc.).
    ''' </summary>
    Protected Overrides Sub GetConfigInfo()
        Me.BackColor = ACCTivate.AcctivateColors.Control
        ' All processor panels are stacked on the same spot, so only their visibility decides
        ' which one shows.
        Me.pnlANet.Left = Me.pnlCCNone.Left
        Me.pnlANet.Top = Me.pnlCCNone.Top
        Me.pnlIntuit.Left = Me.pnlCCNone.Left
        Me.pnlIntuit.Top = Me.pnlCCNone.Top
        ' The status label overlays the link label; ShowPanel shows one or the other.
        Me.lblIntuit.Top = Me.llIntuit.Top
        Me.lblIntuit.Left = Me.llIntuit.Left
        Dim selLinks As List(Of CCProcessors)
        Using oSession As ACCTivate.Session = User.OpenSession()
            Dim CCProcessor As String
            Dim CCProcessorIndex As Integer
            CCProcessor = oSession.Company.GetOptionStr("OrderProcessing", "CCProcessor")
            ' The option is stored as the enum's number; text that is not an integer, such as
            ' "abc", falls back to none.
            If Integer.TryParse(CCProcessor, CCProcessorIndex) Then
                Me.m_CCProcessor = CType(CCProcessorIndex, ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor)
            Else
                Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPNone
            End If
            ' Also catches numbers with no enum member, e.g. "99", and the value -1, both mapped
            ' to none.
            If Not System.Enum.IsDefined(GetType(ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor), Me.m_CCProcessor) OrElse Me.m_CCProcessor = -1 Then Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPNone
            Select Case Me.m_CCProcessor
                Case ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPAuthorizeDotNet
                    Me.txtANetLoginID.Text = ACCTivate.Common.DecryptPassword(oSession.Company.GetOptionStr("AuthorizeDotNet", "LoginID"), "DISK_PASSPHRASE_PLACEHOLDER")
                    Me.txtANetTransactionKey.Text = ACCTivate.Common.DecryptPassword(oSession.Company.GetOptionStr("AuthorizeDotNet", "TransactionKey"), "DISK_PASSPHRASE_PLACEHOLDER")
                Case ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPIntuit

                    ' An empty decrypted refresh token means no usable connection, so the
                    ' processor is reset to none.
                    Me._IntuitRefreshToken = ACCTivate.Common.DecryptPassword(oSession.Company.GetOptionStr("IntuitPayments", "RefreshToken"), "DISK_PASSPHRASE_PLACEHOLDER")
                    If Me._IntuitRefreshToken = "" Then
                        Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPNone
                        Me._IntuitConnected = False
                    Else
                        Me._IntuitConnected = True
                    End If
            End Select
        End Using

        selLinks = New List(Of CCProcessors)
        With selLinks
            .Add(New CCProcessors("Authorize.Net", ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPAuthorizeDotNet))
            .Add(New CCProcessors("Intuit Payments", ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPIntuit))
        End With
        With Me.cmbCCProcessor
            .DataSource = selLinks
            .DisplayMember = "Name"
            .ValueMember = "Value"
            ' The combo always starts on its first entry; the stored processor affects only
            ' m_CCProcessor and the panel shown.
            .SelectedIndex = 0
        End With
        Me.ShowPanel()
    End Sub


    ''' <summary>
    '''   Save configuration info (to database, etc.).
    ''' </summary>
    Protected Overrides Sub SaveConfigInfo()
        Using o As ACCTivate.Session = User.OpenSession(ACCTivate.EN_TRANSACTION.kNotInTransaction)

            Dim sLoginID, sTransactionKey As String
            Dim bUpdateRealmAndToken As Boolean
            sLoginID = ""
            sTransactionKey = ""
            ' Defaults to True, so for none or Authorize.Net the Intuit realm and token are
            ' overwritten with the current field values.
            bUpdateRealmAndToken = True
            ' Format "d" writes the numeric value, matching the Integer.TryParse used when
            ' loading.
            o.Company.SetOption("OrderProcessing", "CCProcessor", Me.m_CCProcessor.ToString("d"))
            Select Case Me.m_CCProcessor
                Case ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPAuthorizeDotNet
                    ' Encrypt the login ID.
                    sLoginID = ACCTivate.Common.EncryptPassword(Me.txtANetLoginID.Text.Trim, "DISK_PASSPHRASE_PLACEHOLDER")
                    ' Encrypt the transaction key.
                    sTransactionKey = ACCTivate.Common.EncryptPassword(Me.txtANetTransactionKey.Text.Trim, "DISK_PASSPHRASE_PLACEHOLDER")
                Case ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPIntuit
                    ' An unchanged Intuit connection keeps the realm and token already stored.
                    bUpdateRealmAndToken = Me._IntuitChanged
            End Select

            ' Store the credentials.
            o.Company.SetOption("AuthorizeDotNet", "LoginID", sLoginID)
            ' Written for every processor; for anything other than Authorize.Net both are empty
            ' strings, which clears stored credentials.
            o.Company.SetOption("AuthorizeDotNet", "TransactionKey", sTransactionKey)
            If bUpdateRealmAndToken Then
                With o.Company
                    .SetOption("IntuitPayments", "RealmID", _IntuitRealmID)
                    .SetOption("IntuitPayments", "RefreshToken", ACCTivate.Common.EncryptPassword(_IntuitRefreshToken, "DISK_PASSPHRASE_PLACEHOLDER"))
                End With
                ' Whenever the Intuit realm and token are rewritten, the QBMSConnectionTicket
                ' column of tbSystem is cleared as well.
                Using oCmd As New System.Data.SqlClient.SqlCommand("UPDATE tbSystem SET QBMSConnectionTicket=NULL", o.Connections.ConnectionADODotNet)
                    oCmd.ExecuteNonQuery()
                End Using
            End If
        End Using
    End Sub


    ''' <summary>
    '''   Locks entry to prevent changes.
    ''' </summary>
    Protected Overrides Sub LockEntry()
        MyBase.LockEntry()
        ' Stops an authorization that is still awaiting a browser response, so the control cannot
        ' be changed while locked.
        If Not Me._oOAuth Is Nothing Then Me._oOAuth.CancelListener()
        Me.pictConnectToQB.Enabled = False
        Me.btnDisconnectIntuit.Enabled = False
    End Sub


    ''' <summary>
    '''   Unlocks entry to allow changes.
    ''' </summary>
    Protected Overrides Sub UnlockEntry()
        MyBase.UnlockEntry()
        Me.pictConnectToQB.Enabled = True
        Me.btnDisconnectIntuit.Enabled = True
    End Sub

    Private Async Sub pictConnectToQB_Click(sender As Object, e As EventArgs) Handles pictConnectToQB.Click
        ' The Intuit client ID, secret and discovery URL depend on TestMode.
        Dim oIntuit As New ACCTivate.IntuitProcessCreditCard(Me.TestMode)
        Me._oOAuth = New ACCTivate.OAuth2Client(oIntuit.OAuthClientID, oIntuit.OAuthClientSecret, oIntuit.OAuthDiscoveryURL)
        Me.pictConnectToQB.Visible = False
        Me.llIntuit.Visible = False
        Me.lblIntuit.Text = My.Resources.Resources.StringConnectingToQB
        Me.lblIntuit.Visible = True
        ' The connecting message stays shown while this waits for the user to finish in the
        ' browser.
        Dim bAuthorized As Boolean = Await Me._oOAuth.StartAuthorizationAsync(ACCTivate.IntuitProcessCreditCard.OAuthScope)
        SetForegroundWindow(Me.hwndMain)
        If bAuthorized = False Then
            Dim sError As String
            ' A denied authorization gets a friendlier message; any other error text is shown as
            ' is, and an empty one shows no box.
            If Me._oOAuth.ErrorMessage = "OAuth authorization error: access_denied" Then
                sError = "You did not authorize Acctivate to connect to your Intuit Payments account."
            Else
                sError = Me._oOAuth.ErrorMessage
            End If
            If sError <> "" Then MsgBox(sError, MsgBoxStyle.Critical)
            Me.llIntuit.Visible = True
            Me.pictConnectToQB.Visible = True
            Me.lblIntuit.Visible = False
            Return
        End If
        With Me._oOAuth
            Me._IntuitRealmID = .RealmID
            ' The access token goes straight to the company object; only the realm and refresh
            ' token wait for SaveConfigInfo.
            Me.User.Company.IntuitPaymentsAccessToken = .AccessToken
            Me._IntuitRefreshToken = .RefreshToken
            Me._IntuitConnected = True
            Me._IntuitChanged = True
        End With
        Me.lblIntuit.Text = My.Resources.Resources.StringConnectedToQB
        Me.pictConnectToQB.Visible = False
        Me.btnDisconnectIntuit.Visible = True
    End Sub
    Private Async Sub btnDisconnectIntuit_Click(sender As Object, e As EventArgs) Handles btnDisconnectIntuit.Click
        Dim oIntuit As New ACCTivate.IntuitProcessCreditCard(Me.TestMode)

        Dim oOAuth As New ACCTivate.OAuth2Client(oIntuit.OAuthClientID, oIntuit.OAuthClientSecret, oIntuit.OAuthDiscoveryURL)
        Dim bRevoked As Boolean = Await oOAuth.Revoke(Me._IntuitRefreshToken)
        ' An HTTP 400 reply from the revoke call is treated as already revoked, so the local
        ' connection is still removed.
        If Not bRevoked AndAlso oOAuth.ErrorMessage = "HTTP 400" Then bRevoked = True
        If bRevoked Then
            Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPNone
            Me._IntuitConnected = False
            Me._IntuitChanged = True
            Me._IntuitRealmID = ""
            Me._IntuitRefreshToken = ""
            ' Saves at once with processor none and _IntuitChanged True, so the stored realm and
            ' token are replaced by empty values.
            Me.SaveConfigInfo()
            Me.ShowPanel()
            Return
        End If
        Dim sProblem As String = oOAuth.ErrorMessage
        Dim sError As String
        ' Known HTTP status texts become explanatory messages; anything else shows the client's
        ' error text.
        Select Case sProblem
            Case "HTTP 401" : sError = "The authorization header was incorrect. Please contact Acctivate support for assistance."
            Case "HTTP 500" : sError = "There has been a temporary error with Intuit's servers. Please try again later."
            Case Else : sError = oOAuth.ErrorMessage
        End Select
        MsgBox($"Could not disconnect from QuickBooks: {sError}", MsgBoxStyle.Critical)
    End Sub

    Private Sub btnConfigCC_Click(sender As Object, e As EventArgs) Handles btnConfigCC.Click
        ' The processor chosen in the combo takes effect only when the configure button is
        ' pressed.
        Me.m_CCProcessor = DirectCast(Me.cmbCCProcessor.SelectedValue, ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor)
        Me.ShowPanel()
    End Sub
    Private Sub LinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked, llIntuit.LinkClicked
        ' Opens the text covered by the clicked link, taken from the label's own text by the
        ' link's start and length.
        Dim target As String = DirectCast(sender, LinkLabel).Text.Substring(e.Link.Start, e.Link.Length)
        Process.Start(target)
    End Sub
    Private Sub ShowPanel()
        ' Each panel compares against a different value, so at most one panel is visible.
        Me.pnlCCNone.Visible = Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPNone
        Me.pnlANet.Visible = Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPAuthorizeDotNet
        Me.pnlIntuit.Visible = Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPIntuit
        If Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPIntuit Then
            ' Intuit.
            Me.llIntuit.Visible = Not Me._IntuitConnected
            Me.pictConnectToQB.Visible = Not Me._IntuitConnected
            Me.lblIntuit.Visible = Me._IntuitConnected
            Me.btnDisconnectIntuit.Visible = Me._IntuitConnected
            ' Applied even when not connected, where the label is hidden; a later successful
            ' connect replaces it with the connected text.
            Me.lblIntuit.Text = My.Resources.Resources.StringDisconnectFromQB
        End If
    End Sub
    Private Sub btnRemoveANet_Click(sender As Object, e As EventArgs) Handles btnRemoveANet.Click
        ' Only resets memory and the form; stored credentials are cleared when SaveConfigInfo next
        ' runs and writes empty values.
        Me.m_CCProcessor = ACCTivateApp.ACCTivateAppInterfaces.ENCCProcessor.CCPNone
        Me.txtANetLoginID.Text = ""
        Me.txtANetTransactionKey.Text = ""
        Me.ShowPanel()

    End Sub
    ''' <summary>
    ''' Swaps in the hover image; MouseLeave restores the default one.
    ''' </summary>
    Private Sub pictConnectToQB_MouseEnter(sender As Object, e As EventArgs) Handles pictConnectToQB.MouseEnter
        DirectCast(sender, PictureBox).Image = My.Resources.C2QB_hover
    End Sub

    Private Sub pictConnectToQB_MouseLeave(sender As Object, e As EventArgs) Handles pictConnectToQB.MouseLeave
        DirectCast(sender, PictureBox).Image = My.Resources.C2QB_default
    End Sub

End Class
