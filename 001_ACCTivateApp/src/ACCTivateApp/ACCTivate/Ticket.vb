' Reads handheld ticket definitions from tbHandheldTicket, either all rows or those of one module,
' as a DataSet table named HandheldTicket.
Namespace ACCTivateApp.ACCTivate

Public Class Ticket

	Public Shared Function GetTicketDefinitions(Session As Session) As DataSet
		Return Session.Connections.ReturnDataSet("SELECT * FROM tbHandheldTicket", "HandheldTicket", False)
	End Function

	Public Shared Function GetModuleTicketDefinitions(Session As Session, ModuleID As String) As DataSet
		' ModuleID goes through Common.PrepLIKEString before it is put between quotes in the SQL
		' text.
		Return Session.Connections.ReturnDataSet("SELECT * FROM tbHandheldTicket WHERE ModuleID='" + Common.PrepLIKEString(ModuleID) + "'", "HandheldTicket", False)
	End Function

End Class

End Namespace
