Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Synchronization contract with an external system addressed through UserID, Password,
	''' CompanyID and EntityID; the read-only Exception and ErrorMessage properties sit beside the
	''' Boolean-returning sync and copy methods.
	''' </summary>
	Public Interface IIntacct
		''' <summary>
		''' SyncOneBillEntry and SyncOneInvoiceEntry take an Operation string, the key on each side,
		''' and FromACCT giving the direction.
		''' </summary>
		Sub SyncOneBillEntry(Operation As String, ACCTKey As String, IntacctKey As String, FromACCT As Boolean)
		Function SyncJournals() As Boolean
		Function GetClassList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.[class])
		Function GetLocationList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.location)
		Function GetDepartmentList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.department)
		Function GetProjectList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.project)
		Sub CopyCompanyInfo()
		Sub SyncOneInvoiceEntry(Operation As String, ACCTKey As String, IntacctKey As String, FromACCT As Boolean)
		Property UserID As String
		Property Password As String
		Property CompanyID As String
		Property EntityID As String
		ReadOnly Property Exception As Exception
		ReadOnly Property ErrorMessage As String
		Function DoSync() As Boolean
		Function DoCopy() As Boolean
		Function SyncARTerms() As Boolean
		Function SyncAPTerms() As Boolean
	End Interface
End Namespace
