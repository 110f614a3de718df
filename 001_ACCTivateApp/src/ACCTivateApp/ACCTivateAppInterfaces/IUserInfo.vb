Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Every member is read-only: company, logon ID, logon time, machine name, user number and a
	''' Licensed flag.
	''' </summary>
	Public Interface IUserInfo
		ReadOnly Property CompanyID As String
		ReadOnly Property Licensed As Boolean
		ReadOnly Property LogonID As String
		ReadOnly Property LogonTime As Date
		ReadOnly Property MachineName As String
		ReadOnly Property UserNumber As Integer
	End Interface
End Namespace
