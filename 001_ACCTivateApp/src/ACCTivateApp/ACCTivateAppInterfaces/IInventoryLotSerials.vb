Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IInventoryLotSerials
		Property Session As ISession
		Property Log As ACCTivate.DataExchange.Log
		''' <summary>
		''' Looks up by product GUID and number; bSearchDatabase and bCreateIfNotFound control
		''' whether the database is searched and whether a record is created when none matches.
		''' </summary>
		Function FindByNumber(sGUIDProduct As String, sNumber As String, bSearchDatabase As Boolean, bCreateIfNotFound As Boolean) As IInventoryLotSerial
		Function FindByGUIDINVLotSerial(sGUIDINVLotSerial As String) As IInventoryLotSerial
	End Interface
End Namespace
