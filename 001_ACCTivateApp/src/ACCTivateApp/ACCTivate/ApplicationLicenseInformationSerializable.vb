' Holds a flat copy of an ApplicationLicenseInformation in public fields, filled by the copying
' constructor, which also stores the source's option string and rewrites one version value.
Namespace ACCTivateApp.ACCTivate

  Public Class ApplicationLicenseInformationSerializable

    Public Timestamp As DateTime
    Public Licensed As Boolean
    Public Trial As Boolean
    Public Expired As Boolean
    Public Deactivated As Boolean
    Public LicenseBits As String

    Public ShortTrialMessage As String
    Public LongTrialMessage As String
    Public LongTrialMessagePriority As ApplicationLicenseInformation.MessagePriority
    Public Restriction As ApplicationLicenseInformation.TrialRestriction

    Public TrialCount As Integer
    Public DesktopUserCount As Integer
    Public MobileDeviceCount As Integer
    Public EDIPartnerCount As Integer
    Public WebStoreCount As Integer

    Public StartDate As System.Nullable(Of DateTime)
    Public ExpirationDate As System.Nullable(Of DateTime)

    Public LicensedTo As String
    Public RegisteredBy As String

    Public Message As String
    Public LatestAllowedVersion As String

    Public GUIDRegistration As Guid?

    Public LoginID As String
    Public MachineID As String
    Public Counter As Integer

    ''' <summary>
    ''' Leaves every field at its default value, so an instance can be created empty and then filled
    ''' one field at a time, for example when reading stored data.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal Source As ApplicationLicenseInformation)
      Timestamp = Source.Timestamp
      Licensed = Source.Licensed
      Trial = Source.Trial
      Expired = Source.Expired
      ' Stores the string returned by the source's LicOptions call, so these bits reflect that
      ' method's result at the moment of copying.
      LicenseBits = Source.LicOptions()
      ShortTrialMessage = Source.ShortTrialMessage
      LongTrialMessage = Source.LongTrialMessage
      LongTrialMessagePriority = Source.LongTrialMessagePriority
      Restriction = Source.Restriction
      TrialCount = Source.TrialCount
      DesktopUserCount = Source.DesktopUserCount
      MobileDeviceCount = Source.MobileDeviceCount
      EDIPartnerCount = Source.EDIPartnerCount
      WebStoreCount = Source.WebStoreCount
      StartDate = New System.Nullable(Of DateTime)(Source.StartDate)
      ExpirationDate = Source.ExpirationDate
      LicensedTo = Source.LicensedTo
      RegisteredBy = Source.RegisteredBy
      Message = Source.Message
      ' A source value of "any" becomes an empty string, while any other value, such as "5.2", is
      ' copied unchanged.
      LatestAllowedVersion = If(Source.LatestAllowedVersion = "any", "", Source.LatestAllowedVersion)
      GUIDRegistration = Source.GUIDRegistration
      LoginID = Source.LoginID
      MachineID = Source.MachineID
      Counter = Source.Counter
    End Sub

  End Class

End Namespace
