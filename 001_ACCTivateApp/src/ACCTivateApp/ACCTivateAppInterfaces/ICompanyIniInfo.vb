Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Read-only connection settings for one company: database names, user IDs, passwords and
	''' datasources for the ACCTivate database and for VELVATRA, plus a company ID, a description
	''' and QBFile.
	''' </summary>
	Public Interface ICompanyIniInfo
		ReadOnly Property ACCTivateDatabaseName As String
		ReadOnly Property ACCTivateDatabasePassword As String
		ReadOnly Property ACCTivateDatabaseUserID As String
		''' <summary>
		''' Each datasource is exposed twice, once as a name string and once as an IDatasource
		''' object.
		''' </summary>
		ReadOnly Property ACCTivateDatasource As IDatasource
		ReadOnly Property ACCTivateDatasourceName As String
		ReadOnly Property CompanyDescription As String
		ReadOnly Property CompanyID As String
		ReadOnly Property VELVATRADatabase As String
		ReadOnly Property VELVATRADatasource As IDatasource
		ReadOnly Property VELVATRADatasourceName As String
		ReadOnly Property VELVATRAPassword As String
		ReadOnly Property VELVATRAPath As String
		ReadOnly Property VELVATRAUserID As String
		ReadOnly Property QBFile As String
	End Interface
End Namespace
