Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IInventorySession
		Property Log As ACCTivate.DataExchange.Log
		''' <summary>
		''' Takes a caller-owned ArrayList; TransactionType, Source and RegNumber are read-only,
		''' while the dates and OpenedBy are settable.
		''' </summary>
		Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList)
		Property TransactionDate As Date
		Property RegDate As Date
		ReadOnly Property TransactionType As String
		ReadOnly Property Source As String
		Property OpenedBy As String
		ReadOnly Property RegNumber As Integer
	End Interface
End Namespace
