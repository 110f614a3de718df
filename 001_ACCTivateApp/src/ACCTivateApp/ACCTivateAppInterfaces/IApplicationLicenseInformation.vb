Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Every member is read-only. Per-option questions go through IsAuthorized and IsDiscontinued;
	''' the rest are flat values, such as the four seat counts.
	''' </summary>
	Public Interface IApplicationLicenseInformation
		ReadOnly Property Timestamp As DateTime
		ReadOnly Property Licensed As Boolean
		ReadOnly Property Trial As Boolean
		ReadOnly Property Expired As Boolean
		ReadOnly Property InGracePeriod As Boolean
		ReadOnly Property ShortTrialMessage As String
		ReadOnly Property LongTrialMessage As String
		''' <summary>
		''' LongTrialMessage has its own MessagePriority; ShortTrialMessage has none.
		''' </summary>
		ReadOnly Property LongTrialMessagePriority As MessagePriority
		ReadOnly Property Restriction As TrialRestriction
		ReadOnly Property TrialCount As Integer
		ReadOnly Property StartDate As DateTime
		ReadOnly Property DesktopUserCount As Integer
		ReadOnly Property MobileDeviceCount As Integer
		ReadOnly Property EDIPartnerCount As Integer
		ReadOnly Property WebStoreCount As Integer
		''' <summary>
		''' ExpirationDate is a Date and StartDate a DateTime, which are the same .NET type under
		''' two VB spellings.
		''' </summary>
		ReadOnly Property ExpirationDate As Date
		ReadOnly Property LicensedTo As String
		ReadOnly Property RegisteredBy As String
		ReadOnly Property LatestAllowedVersion As String
		ReadOnly Property Message As String
		ReadOnly Property LoginID As String
		ReadOnly Property MachineID As String
		ReadOnly Property Counter As Integer
		Function IsAuthorized(ByVal OptionNum As LicenseOption) As Boolean
		Function IsDiscontinued(ByVal OptionNum As LicenseOption) As Boolean
	End Interface
End Namespace
