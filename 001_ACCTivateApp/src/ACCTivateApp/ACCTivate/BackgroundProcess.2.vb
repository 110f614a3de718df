' Delegate signature for work that is handed a BackgroundProcessReporter.
Namespace ACCTivateApp.ACCTivate
	Public Delegate Sub BackgroundSubroutine(Process As BackgroundProcessReporter)
End Namespace
