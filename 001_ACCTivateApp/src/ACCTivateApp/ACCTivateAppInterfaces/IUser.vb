Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Refresh returns an IUser, and OpenSession returns an ISession. All identity and salesperson
	''' fields are read-only.
	''' </summary>
	Public Interface IUser
		Function Refresh() As IUser
		''' <summary>
		''' ConnectionTimeout is 15 when omitted.
		''' </summary>
		Function OpenSession(Optional ByVal ConnectionTimeout As Integer = 15) As ISession
		ReadOnly Property CompanyID As String
		ReadOnly Property LogonID As String
		ReadOnly Property GUIDAccess As String
		ReadOnly Property Application As IApplication
		ReadOnly Property RestrictBySalesperson As Boolean
		''' <summary>
		''' GetAccessPermission returns a String, not a Boolean, for a given permission group and
		''' permission name.
		''' </summary>
		Function GetAccessPermission(ByVal PermissionGroup As String, ByVal Permission As String) As String
		''' <summary>
		''' Options are read by name as String or Boolean, but written through one SetOption that
		''' takes an Object.
		''' </summary>
		Function GetOptionStr(ByVal OptionName As String) As String
		Function GetOptionBool(ByVal OptionName As String) As Boolean
		Sub SetOption(ByVal OptionName As String, ByVal Value As Object)
		ReadOnly Property CompanyConnectionInformation As ICompanyConnectionInformation
		ReadOnly Property Company As ICompany
		ReadOnly Property FullName As String
		ReadOnly Property SalespersonID As String
		ReadOnly Property SalespersonName As String
		ReadOnly Property Email As String
	End Interface
End Namespace
