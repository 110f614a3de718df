Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IPO
		''' <summary>
		''' Takes both recordsets ByRef and returns Boolean, with BalanceMsg as a ByRef text output.
		''' </summary>
		Function PO_CheckTotals(Session As ISession, ByRef rsPO As ADODB.Recordset, ByRef rsPODetail As ADODB.Recordset, ByRef BalanceMsg As String) As Boolean
		Sub RecalcPODetailTax(Session As ISession, GUIDPO As String)
	End Interface
End Namespace
