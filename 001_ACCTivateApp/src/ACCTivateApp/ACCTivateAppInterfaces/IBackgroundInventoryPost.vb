' One call taking a register number and a rollback-on-warnings flag.
Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IBackgroundInventoryPost
		Sub StartPostInventoryTransaction(RegNumber As Integer, RollbackOnWarnings As Boolean)
	End Interface
End Namespace
