' Friend scope limits this to the assembly; one filtered download writes orders and customers to
' separate files.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Friend Interface IGenericDownload
		Sub Download(ByVal Filters As FilterOperator, ByVal OrdersOutFilename As String, ByVal CustomersOutFilename As String)
	End Interface
End Namespace
