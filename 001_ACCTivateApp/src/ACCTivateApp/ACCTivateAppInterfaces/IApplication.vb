Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Covers licensing, user validation and company access for one application instance. OpenUser
	''' and the two Validate methods return part of their results through ByRef parameters.
	''' </summary>
	Public Interface IApplication
		Function GetLicenseOptionName(ByVal OptionNum As Integer) As String
		Function GetUserList() As IUserInfo()
		Function IsAuthorized(ByVal OptionNum As LicenseOption) As Boolean
		Sub CheckAuthorization(ByVal OptionNum As LicenseOption)
		''' <summary>
		''' The array overload takes several license options in a single call.
		''' </summary>
		Sub CheckAuthorization(ByVal OptionNums() As LicenseOption)
		ReadOnly Property Trial As Boolean
		ReadOnly Property TrialCount As Integer
		ReadOnly Property Expired As Boolean
		ReadOnly Property TrialExpired As Boolean
		ReadOnly Property Restriction As TrialRestriction
		ReadOnly Property LicOptionsText As String
		ReadOnly Property LicOptionArray As String()
		ReadOnly Property LicOptions As String
		ReadOnly Property MaxAuthorizedUsers As Integer
		ReadOnly Property CurrentDesktopUserCount As Integer
		Function License() As IApplicationLicenseInformation
		Sub RecheckLicense()
		Sub RecheckLicense(ByVal ForceCheck As Boolean)
		''' <summary>
		''' Both counts come back through the ByRef parameters; the Sub itself returns nothing.
		''' </summary>
		Sub UserCount(ByRef CurrentUsers As Integer, ByRef LicensedUsers As Integer)
		Function OpenUser(ByVal CompanyID As String, ByVal LogonID As String, ByVal Password As String, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean) As IUser
		Sub Close()
		''' <summary>
		''' UserID is ByRef, so its value may differ after the call. SalespersonPKValue,
		''' RestrictBySalesperson and the nullable GUIDAccess are also ByRef, alongside the Boolean
		''' result.
		''' </summary>
		Function ValidateUser(ByVal CompanyID As String, ByRef UserID As String, ByVal Password As String, ByRef SalespersonPKValue As String, ByRef RestrictBySalesperson As Boolean, ByRef GUIDAccess As System.Nullable(Of Guid)) As Boolean
		''' <summary>
		''' Counterpart of ValidateUser that takes GUIDAccess by value instead of a password, and
		''' returns UserID through ByRef.
		''' </summary>
		Function ValidateAccount(ByVal CompanyID As String, ByVal GUIDAccess As System.Guid, ByRef UserID As String, ByRef SalespersonPKValue As String, ByRef RestrictBySalesperson As Boolean) As Boolean
		ReadOnly Property Configuration As IApplicationConfiguration
		Sub Register(ByVal LoginID As String, ByVal Password As String, ByVal Warn As Boolean)
		Sub Unregister(ByVal LoginID As String, ByVal Password As String)
		ReadOnly Property Registered As Boolean
		Function OpenCompanyConnectionInformation(ByVal CompanyID As String) As ICompanyConnectionInformation
	End Interface
End Namespace
