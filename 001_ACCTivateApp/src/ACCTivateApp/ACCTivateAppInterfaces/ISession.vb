Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' A session gives read-only access to its user, company, application, connection information
	''' and connections, so none of them can be replaced through this interface.
	''' </summary>
	Public Interface ISession
		ReadOnly Property User As IUser
		ReadOnly Property Company As ICompany
		ReadOnly Property Application As IApplication
		ReadOnly Property CompanyConnectionInformation As ICompanyConnectionInformation
		ReadOnly Property Connections As IConnections
	End Interface
End Namespace
