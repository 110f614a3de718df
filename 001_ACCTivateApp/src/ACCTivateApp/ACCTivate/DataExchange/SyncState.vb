' Holds shared state for a sync run: log folder, per-template orders, customers and error and
' warning counts, pending customers and an import-complete flag.
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class SyncState
	Public LogDirectory As String
	Public TemplateStates As New List(Of TemplateState)
	Public PendingIntacctCustomers As New List(Of ACCTivate.Documents.Customer)
	Public ImportComplete As Boolean
End Class
Public Class TemplateState
	Public Template As ShoppingCartTemplate
	Public Orders As OrdersFromXML
	Public Customers As CustomersFromXML
	Public ErrorCount As Integer
	Public WarningCount As Integer
End Class
End Namespace
