' Settings panel for Intacct connection details, overriding ConfigControl's load and save hooks.
' Both hooks open a session from User and read or write the company options Company, User,
' Password and EntityID under the "Intacct" section. The password is encrypted on save and
' decrypted on load, so the key passed in both places must stay identical or stored passwords stop
' decrypting.
Namespace ACCTivateApp.ACCTivate

<ComClass(ConfigIntacct.ClassId, ConfigIntacct.InterfaceId, ConfigIntacct.EventsId)>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Drawing.ToolboxBitmap(GetType(ConfigIntacct))>
Partial Public Class ConfigIntacct 'Acctivate module
    Inherits ACCTivateApp.ACCTivate.ConfigControl

    ''' <summary>
    ''' Fixed COM identities used by the ComClass attribute; changing them breaks registration for
    ''' existing COM clients.
    ''' </summary>
    Public Const ClassId As String = "D5B4C57C-7692-4CC4-B359-CE1474A9AAF4"
    Public Const InterfaceId As String = "1C6D1B61-A67A-4ECA-AB2A-1F3B3CFCCE97"
    Public Const EventsId As String = "19DC7B90-81A7-4E81-ACAA-22DEF8DAC60B"

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "inherited"

    Protected Overrides ReadOnly Property ConfigCaption As String
        Get
            Return "Intacct"
        End Get
    End Property

    Protected Overrides Sub GetConfigInfo()

        ' Using disposes the session as soon as the fields are filled.
        Using session As Session = CType(User.OpenSession(), Session)
            With session.Company
                txtCompanyID.Text = .GetOptionStr("Intacct", "Company")
                txtUserID.Text = .GetOptionStr("Intacct", "User")
                txtPassword.Text = DecryptPassword(.GetOptionStr("Intacct", "Password"), "<PASSWORD_ENCRYPTION_KEY>")
                txtEntityID.Text = .GetOptionStr("Intacct", "EntityID")
            End With
        End Using

    End Sub

    Protected Overrides Sub SaveConfigInfo()
        Using session As Session = CType(User.OpenSession(), Session)
            With session.Company
                ' Each value is trimmed before saving, so surrounding spaces, even in the
                ' password, are never stored.
                .SetOption("Intacct", "Company", txtCompanyID.Text.Trim)
                .SetOption("Intacct", "User", txtUserID.Text.Trim)
                .SetOption("Intacct", "Password", EncryptPassword(txtPassword.Text.Trim, "<PASSWORD_ENCRYPTION_KEY>"))
                .SetOption("Intacct", "EntityID", txtEntityID.Text.Trim)
            End With
        End Using
    End Sub


#End Region

End Class
End Namespace
