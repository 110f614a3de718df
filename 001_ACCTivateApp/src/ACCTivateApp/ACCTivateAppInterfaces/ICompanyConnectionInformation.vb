Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' OpenCompany yields an ICompany, and GetDbStatistics yields size and version figures through
	''' IDbStatistics.
	''' </summary>
	Public Interface ICompanyConnectionInformation
		Function OpenCompany() As ICompany
		ReadOnly Property CompanyIniInfo As ICompanyIniInfo
		Function GetDbStatistics() As IDbStatistics
	End Interface
End Namespace
