' Opens company-level objects for a hosted installation, where each company's configuration lives
' in its own folder under HostedACCTivatePath. Every method builds a fresh
' ApplicationConfiguration from the stored application name, version and that folder; nothing is
' cached between calls. OpenApplication then opens the Application from it, and OpenUser goes one
' step further and opens a user through that Application.
Namespace ACCTivateApp.ACCTivate
  Public Class HostedApplication
    Private ApplicationName As String
    Private ApplicationVersion As String
    Private HostedACCTivatePath As String

    Public Sub New(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal HostedACCTivatePath As String)
      Me.ApplicationName = ApplicationName
      Me.ApplicationVersion = ApplicationVersion
      Me.HostedACCTivatePath = HostedACCTivatePath
    End Sub


    Public Function OpenApplicationConfiguration(ByVal GUIDCompany As Guid) As ApplicationConfiguration
      ' The folder is HostedACCTivatePath, then "\Companies\", then the GUID in its default form:
      ' 32 hex digits in hyphenated groups of 8-4-4-4-12.
      Dim ApplicationConfiguration As New ApplicationConfiguration(Me.ApplicationName, _
                                                                   Me.ApplicationVersion, _
                                                                   HostedACCTivatePath & "\Companies\" & GUIDCompany.ToString)

      Return ApplicationConfiguration
    End Function

    Public Function OpenApplication(ByVal GUIDCompany As Guid, ByVal AllocateApplicationLicense As Boolean) As Application
      Dim ApplicationConfiguration As New ApplicationConfiguration(Me.ApplicationName, _
                                                                   Me.ApplicationVersion, _
                                                                   HostedACCTivatePath & "\Companies\" & GUIDCompany.ToString)

      Return ApplicationConfiguration.OpenApplication(AllocateApplicationLicense)
    End Function

    Public Function OpenUser(ByVal GUIDCompany As Guid, _
                             ByVal AllocateApplicationLicense As Boolean, _
                             ByVal CompanyID As String, ByVal LogonID As String, _
                             ByVal Password As String, ByVal MachineName As String, _
                             ByVal AllocateUserLicense As Boolean) As User
      Dim ApplicationConfiguration As New ApplicationConfiguration(Me.ApplicationName, _
                                                                   Me.ApplicationVersion, _
                                                                   HostedACCTivatePath & "\Companies\" & GUIDCompany.ToString)

      ' AllocateApplicationLicense applies to this Application and AllocateUserLicense to the user
      ' opened from it. Only the user is returned.
      Dim Application As Application = ApplicationConfiguration.OpenApplication(AllocateApplicationLicense)
      Return Application.OpenUser(CompanyID, LogonID, Password, MachineName, AllocateUserLicense)
    End Function
  End Class
End Namespace
