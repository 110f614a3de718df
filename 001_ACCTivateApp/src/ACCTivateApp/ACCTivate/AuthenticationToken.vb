' Holds a company, user, password and machine name, and turns each credential check into an
' exception. The Check methods pass these fields to ApplicationConfiguration, Application or a
' company connection and return quietly on success. On failure they throw an authorization,
' authentication or access-permission exception. The public fields are the only shared state, so
' they must be set, by the four-argument constructor or directly, before any check or OpenUser
' call.
Namespace ACCTivateApp.ACCTivate
Public Class AuthenticationToken

    Public CompanyID As String
    Public UserID As String
    Public Password As String
    Public MachineName As String

    Public Sub New()
    End Sub

    Public Sub New(CompanyID As String, UserID As String, Password As String, MachineName As String)

        MyBase.New()

        Me.CompanyID = CompanyID
        Me.UserID = UserID
        Me.Password = Password
        Me.MachineName = MachineName

    End Sub

    Public Sub CheckHandheldAuthorization(ApplicationConfiguration As ApplicationConfiguration)
        ' Only the machine name identifies the handheld here; the other two arguments are passed
        ' as Nothing.
        If Not ApplicationConfiguration.ValidateHandheldLicense(MachineName, Nothing, Nothing) Then
            Throw New ACCTivateAuthorizationException("Handheld not authorized!")
        End If
    End Sub

    Public Sub CheckAuthentication(Application As Application)
        ' Only the Boolean result matters; the last three arguments are fixed at Nothing, False
        ' and an empty Guid.
        If Not Application.ValidateUser(CompanyID, UserID, Password, Nothing, False, Guid.Empty) Then
            Throw New ACCTivateAuthenticationException("User not authenticated!")
        End If
    End Sub

    Public Sub CheckYNMAccessPermissionAuthorization(Application As Application, PermissionGroup As String, Permission As String, AccessType As Common.AccessPermissionType)

        Dim YNMAuthorization As Common.AccessPermissionType
        ' A company connection is opened on every call, so each permission check looks the
        ' permission up afresh.
        Dim CompanyConnection As CompanyConnectionInformation = Application.OpenCompanyConnectionInformation(CompanyID)
        YNMAuthorization = CompanyConnection.GetAccessPermission(UserID, PermissionGroup, Permission)
        ' Compares the enum's underlying values, so only a requested level above the granted one
        ' throws; an equal or lower grant passes.
        If AccessType > YNMAuthorization Then
            Dim Level As String
            ' Any requested level other than ModifyPermission is reported as read-only in the
            ' message.
            If AccessType = Common.AccessPermissionType.ModifyPermission Then
                Level = "read/write"
            Else
                Level = "read-only"
            End If
            Throw New ACCTivateAccessPermissionException("User " & UserID & " does not have authorization for " & Level & " " & Permission & " privileges in " & PermissionGroup & " group")
        End If

    End Sub

    Public Sub CheckYNAccessPermissionAuthorization(Application As Application, PermissionGroup As String, Permission As String)

        Dim YNAuthorization As Common.AccessPermissionType
        Dim CompanyConnection As CompanyConnectionInformation = Application.OpenCompanyConnectionInformation(CompanyID)
        YNAuthorization = CompanyConnection.GetAccessPermission(UserID, PermissionGroup, Permission)
        ' Only NoPermission fails; any other granted level passes, whatever access type the caller
        ' needs.
        If YNAuthorization = Common.AccessPermissionType.NoPermission Then
            Throw New ACCTivateAccessPermissionException("User " & UserID & " does not have authorization for " & Permission & " privileges in " & PermissionGroup & " group")
        End If

    End Sub

    Public Function OpenUser(Application As Application) As User

        OpenUser = Application.OpenUser(CompanyID, UserID, Password, MachineName, False)

    End Function

End Class
End Namespace
